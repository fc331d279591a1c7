' Computes a coverage rate, a justification code and a status from the five-digit coverage code
' t42bcc. The first digit of the code decides whether the claim goes on, and for some digits the
' t42bald flag decides too. The last four digits then pick either a fixed rate or a call to
' prestaT21X, speciaT20X, traitsncf42 or traittgen. Results come back through the ByRef arguments
' tauxt42bis and justt42bis, and through tauxcomt42bis on some paths. The return value is 1 for a
' fixed rate, -12 or -7 for a rejected code, or whatever the called routine returns. Option
' Compare Text makes every string Case below case-insensitive, so "o" matches "O".
Option Compare Text
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Module Tauremb

    '--------------------------------------------------------------------
    '   TraiT42bis : Calcul du taux des AM à 42BIS
    '--------------------------------------------------------------------

    Function traitt42bis(ByRef t42bregimpat As Object, ByRef t42btyps As Object, ByRef t42bcc As Object, ByRef t42bald As Object, ByRef t42bacc As Object, ByRef t42bdate As Object, ByRef t42bpresta As Object, ByRef t42bspecia As Object, ByRef tauxt42bis As Object, ByRef tauxcomt42bis As Object, ByRef justt42bis As Object) As Short
        Dim dbcles As Short, errcode As Boolean
        Dim rupt As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(1)
        Dim sscond As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(4)

        ' The code is padded to five digits before it is split, so 401 becomes "00401", giving
        ' rupt "0" and sscond "0401". A value over 99999, such as 123456, gives rupt "1" and
        ' sscond "3456", which ends in the final Case Else.
        rupt.Value = Left(VB6.Format(t42bcc, "00000"), 1)
        sscond.Value = Right(VB6.Format(t42bcc, "00000"), 4)
        ' UPGRADE_WARNING: Couldn't resolve default property of object rupt.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Select Case rupt.Value
            ' For first digits 1 to 3, the t42bald flag decides. "O" grants 100 with justification
            ' 4 without looking at the last four digits. "N" falls through to the sscond dispatch.
            ' Empty or any other value rejects with -12.
            Case "1", "2", "3"
                ' UPGRADE_WARNING: Couldn't resolve default property of object t42bald. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If t42bald = "" Then
                    tauxt42bis = 0
                    justt42bis = 0
                    traitt42bis = -12
                    GoTo finsblt
                End If
                ' UPGRADE_WARNING: Couldn't resolve default property of object t42bald. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Select Case t42bald
                    Case "O"
                        tauxt42bis = 100
                        justt42bis = CShort(4)
                        traitt42bis = 1
                        GoTo finsblt
                    Case "N"
                    Case Else
                        tauxt42bis = 0
                        justt42bis = 0
                        traitt42bis = -12
                        GoTo finsblt
                End Select
            ' Digits 0 and 4 to 6 go straight to the sscond dispatch. Any other first character,
            ' including the minus sign that Format puts on a negative code, rejects with -7.
            Case "0", "4", "5", "6"
            Case Else
                tauxt42bis = 0
                justt42bis = 0
                traitt42bis = -7
                GoTo finsblt
        End Select
        ' UPGRADE_WARNING: Couldn't resolve default property of object sscond.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Select Case sscond.Value
            Case "0400"
                dbcles = 8
                ' prestaT21X is called with dbcles 8 on the trimmed act code. A True result gives
                ' 100 and False gives 75, both with justification 0 and status 1.
                If prestaT21X(dbcles, Trim(t42bpresta)) Then
                    tauxt42bis = 100
                    justt42bis = CShort(0)
                    traitt42bis = 1
                Else
                    tauxt42bis = 75
                    justt42bis = CShort(0)
                    traitt42bis = 1
                End If
            Case "0401"
                ' prescripteur OBLAZA
                If medecin_oblaza = -1 Then
                    tauxt42bis = 100
                    justt42bis = CShort(6)
                    traitt42bis = 1
                    ' Prescripteur non OBLAZA
                ElseIf Formsoin.speciaprescrip.SelectedIndex > 0 Then
                    dbcles = 1
                    errcode = speciaT20X(dbcles, Val(CStr(VB6.GetItemData(Formsoin.speciaprescrip, Formsoin.speciaprescrip.SelectedIndex))))
                    If errcode Then
                        tauxt42bis = 100
                        justt42bis = CShort(6)
                        traitt42bis = 1
                    Else
                        ' appel à T42NSN
                        ' gestion du régime
                        traitt42bis = traitsncf42("00100", t42btyps, t42bpresta, tauxt42bis, justt42bis)
                    End If
                Else
                    ' appel à T42NSN
                    traitt42bis = traitsncf42("00100", t42btyps, t42bpresta, tauxt42bis, justt42bis)
                End If
            Case "0402"
                tauxt42bis = 100
                justt42bis = CShort(0)
                traitt42bis = 1
            Case "0403"
                ' appel à T42NSN, zone code couverture à 00100
                traitt42bis = traitsncf42("00100", t42btyps, t42bpresta, tauxt42bis, justt42bis)
            ' Cases 0402, 0404, 0405, 0414 and 0415 need no lookup. Each returns 1 with rate 100,
            ' and they differ only in justification, which is 0 or 5.
            Case "0404", "0405" 'Mobiliers
                tauxt42bis = 100
                justt42bis = CShort(5)
                traitt42bis = 1
            Case "0406"
                ' Cases 0406 to 0413 assign the module-level wregimpat and wcodcouv before calling
                ' traittgen, so those shared variables keep these values afterwards. 0408 and 0411
                ' both map to 00105, and 0409 and 0410 both map to 00104. Only traittgen receives
                ' tauxcomt42bis, and every other branch leaves it as the caller passed it.
                wregimpat = 1
                wcodcouv = "00102"
                ' gestion du régime
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
            Case "0407"
                wregimpat = 1
                wcodcouv = "00106"
                ' gestion du régime
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
            Case "0408"
                wregimpat = 1
                wcodcouv = "00105"
                ' gestion du régime
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
            Case "0409", "0410"
                wregimpat = 1
                wcodcouv = "00104"
                ' gestion du régime
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
            Case "0411"
                wregimpat = 1
                wcodcouv = "00105"
                ' gestion du régime
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
            Case "0412"
                wregimpat = 1
                wcodcouv = "00103"
                ' gestion du régime
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
            Case "0413"
                wregimpat = 1
                wcodcouv = "00107"
                ' gestion du régime
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
            Case "0414"
                tauxt42bis = 100
                justt42bis = CShort(0)
                traitt42bis = 1
            Case "0415"
                tauxt42bis = 100
                justt42bis = CShort(5)
                traitt42bis = 1
            ' An unlisted four-digit suffix rejects with -7, the same status as an unknown first
            ' digit.
            Case Else
                tauxt42bis = 0
                justt42bis = 0
                traitt42bis = -7
        End Select
' Every early exit jumps here, returning the status and ByRef outputs exactly as they were last
' set.
finsblt:
    End Function
End Module
