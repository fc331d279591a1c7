' Works out a coverage rate and a justification code for a T42 line from a five-digit coverage
' code, writing them to tauxt42 and justt42 and returning 1 on success, -7 for an unknown code or
' -12 for a bad t42ald. The leading digit is checked first and can decide the result alone.
' Otherwise the last four digits pick a fixed rate, a test through speciaT20X or prestaT21X, or a
' hand-off to traitsncf42 or traittgen, which fill the same outputs. traitt32 passes everything to
' traittgen.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module Tauremb

    ''' <summary>
    ''' Branches that call no other routine set tauxt42, justt42 and the return value together;
    ''' tauxcomt42 is only passed on to traittgen.
    ''' </summary>
    Public Function traitt42(ByRef t42regimpat As Object, ByRef t42typs As Object, ByRef t42cc As Object, ByRef t42ald As Object, ByRef t42acc As Object, ByRef t42date As Object, ByRef t42presta As Object, ByRef t42specia As Object, ByRef tauxt42 As Object, ByRef tauxcomt42 As Object, ByRef justt42 As Object) As Short
        Dim sstreg As New VB6.FixedLengthString(1)
        Dim sstcoda As New VB6.FixedLengthString(4)
        ' Padding to five digits before splitting means 401 becomes 00401, giving leading digit 0
        ' and suffix 0401, while 10401 gives 1 and 0401.
        sstreg.Value = VB.Left(VB6.Format(t42cc, "00000"), 1)
        sstcoda.Value = VB.Right(VB6.Format(t42cc, "00000"), 4)
        Select Case sstreg.Value
            Case "1", "2", "3"
                ' For leading digits 1 to 3, O ends at rate 100 with justification 4 whatever the
                ' suffix, N goes on to the suffix tests, and an empty or other value fails with
                ' -12 and zeroed outputs.
                If t42ald = "" Then
                    tauxt42 = 0
                    justt42 = 0
                    traitt42 = -12
                    Exit Function
                End If
                Select Case t42ald
                    Case "O"
                        tauxt42 = 100
                        justt42 = 4S
                        traitt42 = 1
                        Exit Function
                    Case "N"
                    Case Else
                        tauxt42 = 0
                        justt42 = 0
                        traitt42 = -12
                        Exit Function
                End Select
            ' Digits 0, 4, 5 and 6 go straight to the suffix tests, and any other first digit
            ' fails with -7.
            Case "0", "4", "5", "6"
            Case Else
                tauxt42 = 0
                justt42 = 0
                traitt42 = -7
                Exit Function
        End Select
        Select Case sstcoda.Value
            Case "0400"
                ' HN is compared untrimmed and gives rate 0 but still success; otherwise presta
                ' list 1 gives 100 and anything else 75.
                If t42presta = "HN" Then
                    tauxt42 = 0
                    justt42 = 0S
                    traitt42 = 1
                Else
                    If prestaT21X(1, Trim(t42presta)) Then
                        tauxt42 = 100
                        justt42 = 0S
                        traitt42 = 1
                    Else
                        tauxt42 = 75
                        justt42 = 0S
                        traitt42 = 1
                    End If
                End If
            Case "0401"
                ' Speciality list 1 or presta list 2 gives 100, and only when both miss does
                ' traitsncf42 decide, with base code 00100.
                If speciaT20X(1, Val(t42specia)) Then
                    tauxt42 = 100
                    justt42 = 0S
                    traitt42 = 1
                Else
                    If prestaT21X(2, CStr(t42presta)) Then
                        tauxt42 = 100
                        justt42 = 0S
                        traitt42 = 1
                    Else
                        traitt42 = traitsncf42("00100", t42typs, t42presta, tauxt42, justt42)
                    End If
                End If
            Case "0402"
                ' A speciality in list 2 together with a presta in list 3 lowers the rate to 75;
                ' every other case here gives 100.
                If speciaT20X(2, Val(t42specia)) Then
                    If prestaT21X(3, Trim(t42presta)) Then
                        tauxt42 = 75
                        justt42 = 0S
                        traitt42 = 1
                    Else
                        tauxt42 = 100
                        justt42 = 0S
                        traitt42 = 1
                    End If
                Else
                    tauxt42 = 100
                    justt42 = 0S
                    traitt42 = 1
                End If
            Case "0403"
                traitt42 = traitsncf42("00100", t42typs, t42presta, tauxt42, justt42)
            Case "0404", "0405"
                tauxt42 = 100
                justt42 = 5S
                traitt42 = 1
            Case "0406"
                ' Suffixes 0406 to 0413 re-run the general routine under regime 1 with a mapped
                ' coverage code, 0409 and 0410 both becoming 00104; wregimpat and wcodcouv are not
                ' local, so these values remain after the call.
                wregimpat = 1
                wcodcouv = "00102"
                traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
            Case "0407"
                wregimpat = 1
                wcodcouv = "00106"
                traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
            Case "0408"
                wregimpat = 1
                wcodcouv = "00105"
                traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
            Case "0409", "0410"
                wregimpat = 1
                wcodcouv = "00104"
                traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
            Case "0411"
                wregimpat = 1
                wcodcouv = "00105"
                traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
            Case "0412"
                wregimpat = 1
                wcodcouv = "00103"
                traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
            Case "0413"
                wregimpat = 1
                wcodcouv = "00107"
                traitt42 = traittgen(wregimpat, t42typs, wcodcouv, t42ald, t42acc, t42date, t42presta, t42specia, tauxt42, tauxcomt42, justt42)
            Case "0414"
                tauxt42 = 100
                justt42 = 0S
                traitt42 = 1
            Case "0415"
                tauxt42 = 100
                justt42 = 5S
                traitt42 = 1
            ' An unknown suffix gives the same -7 as an unknown leading digit.
            Case Else
                tauxt42 = 0
                justt42 = 0
                traitt42 = -7
        End Select
    End Function


    Public Function traitt32(ByRef t32regimpat As Object, ByRef t32typs As Object, ByRef t32cc As Object, ByRef t32ald As Object, ByRef t32acc As Object, ByRef t32date As Object, ByRef t32presta As Object, ByRef t32specia As Object, ByRef tauxt32 As Object, ByRef tauxcomt32 As Object, ByRef justt32 As Object) As Short
        ' Regime 99 is used in place of t32regimpat and t32cc goes through unchanged, so T32 lines
        ' get no suffix mapping.
        traitt32 = traittgen(99, t32typs, t32cc, t32ald, t32acc, t32date, t32presta, t32specia, tauxt32, tauxcomt32, justt32)
    End Function

End Module
