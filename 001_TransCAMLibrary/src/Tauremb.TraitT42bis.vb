' Works out the reimbursement rate and justification code for a T42bis care establishment from its
' centre code, formatted to five digits. The first digit picks the path: city establishments must
' first pass an ALD check, other accepted digits go straight on, and the rest are rejected. The
' last four digits then pick a handling centre. Some centres set the rate directly, while others
' hand off to traitsncf42 or traittgen, which receive the same ByRef output arguments. The
' function returns 1 when a rate is set, -12 for a missing or invalid ALD flag, and -7 for an
' unknown digit or centre.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Module Tauremb
	
    '==============================================
    '$Archive:  $
    '$Revision: 11/08/03 16:56 $
    Function traitt42bis(ByRef t42bregimpat As Object, ByRef t42btyps As Object, ByRef t42bcc As Object, ByRef t42bald As Object, ByRef t42bacc As Object, ByRef t42bdate As Object, ByRef t42bpresta As Object, ByRef t42bspecia As Object, ByRef tauxt42bis As Object, ByRef tauxcomt42bis As Object, ByRef justt42bis As Object) As Short
        ' The fixed-length strings hold exactly one character for the leading digit and four for
        ' the centre.
        Dim wmolec As New VB6.FixedLengthString(1)
        Dim wcentre As New VB6.FixedLengthString(4)

        ' 11/08/03
        ' traite les etablissement de soin T42bis

        wmolec.Value = Left(VB6.Format(t42bcc, "00000"), 1)
        ' Example: t42bcc = 10401 formats to "10401", giving wmolec "1" and wcentre "0401". A
        ' value of 401 formats to "00401", giving "0" and "0401".
        wcentre.Value = Right(VB6.Format(t42bcc, "00000"), 4)

        Select Case wmolec.Value
            ' For leading digits 1 to 3 the ALD flag decides. "O" ends at 100% with justification
            ' 4, "N" falls through to the centre lookup, and an empty or any other value returns
            ' -12 with a zero rate.
            Case "1", "2", "3"
                ' etablissement ville
                If t42bald = "" Then
                    tauxt42bis = 0
                    justt42bis = 0
                    traitt42bis = -12
                    Exit Function
                Else
                    Select Case t42bald

                        Case "O"
                            tauxt42bis = 100
                            justt42bis = CShort(4)
                            traitt42bis = 1
                            Exit Function
                        ' This case is empty on purpose: "N" leaves the Select and carries on to
                        ' the centre switch below.
                        Case "N"
                        Case Else
                            tauxt42bis = 0
                            justt42bis = 0
                            traitt42bis = -12
                            Exit Function
                    End Select
                End If

            ' These digits skip the ALD check entirely and go straight to the centre lookup.
            Case "0", "4", "5", "6"

            ' Any other leading digit, such as 7, 8 or 9, is rejected with -7 before the centre is
            ' looked at.
            Case Else
                tauxt42bis = 0
                justt42bis = 0
                traitt42bis = -7
                Exit Function
        End Select

        ' centres sncf de traitement
        Select Case wcentre.Value

            Case "0400"
                ' Centre 0400 always succeeds. prestaT21X(8, ...), given the trimmed act code,
                ' chooses between 100% and 75%, with justification 0 in both cases.
                If prestaT21X(8, Trim(t42bpresta)) Then
                    tauxt42bis = 100
                    justt42bis = CShort(0)
                    traitt42bis = 1
                Else
                    tauxt42bis = 75
                    justt42bis = CShort(0)
                    traitt42bis = 1
                End If

                Exit Function

            Case "0401"
                ' This branch reads the shared Strfse record, so it must be filled before the
                ' call. Either a medecin_sncf value of -1 (VB True) or a positive prescriber
                ' specialty accepted by speciaT20X(1, ...) gives 100% with justification 6.
                If Strfse.medecin_sncf = -1 Then

                    tauxt42bis = 100
                    justt42bis = CShort(6)
                    traitt42bis = 1
                    Exit Function

                End If

                If Strfse.facfse.ident.speciaprescripteur > 0 Then
                    If speciaT20X(1, Strfse.facfse.ident.speciaprescripteur) Then

                        tauxt42bis = 100
                        justt42bis = CShort(6)
                        traitt42bis = 1
                        Exit Function

                    End If
                End If
                ' Otherwise traitsncf42 decides with coverage "00100". The rate and justification
                ' are passed ByRef so it can set them, and its return value becomes this
                ' function's result.
                traitt42bis = traitsncf42("00100", t42btyps, t42bpresta, tauxt42bis, justt42bis)
                Exit Function

            Case "0402"
                tauxt42bis = 100
                justt42bis = CShort(0)
                traitt42bis = 1
                Exit Function

            Case "0403"
                traitt42bis = traitsncf42("00100", t42btyps, t42bpresta, tauxt42bis, justt42bis)
                Exit Function

            ' Both centres get the same fixed outcome: 100% with justification 5.
            Case "0404", "0405"
                tauxt42bis = 100
                justt42bis = CShort(5)
                traitt42bis = 1
                Exit Function

            Case "0406"
                ' Here the regime is forced to 1 instead of taken from t42bregimpat, and each
                ' centre maps to its own coverage code. tauxcomt42bis is written only through
                ' these traittgen calls.
                wregimpat = 1 : wcodcouv = "00102"
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
                Exit Function

            Case "0407"
                wregimpat = 1 : wcodcouv = "00106"
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
                Exit Function

            Case "0408"
                wregimpat = 1 : wcodcouv = "00105"
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
                Exit Function

            Case "0409", "0410"
                wregimpat = 1 : wcodcouv = "00104"
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
                Exit Function

            Case "0411"
                ' Centre 0411 shares coverage "00105" with centre 0408.
                wregimpat = 1 : wcodcouv = "00105"
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
                Exit Function

            Case "0412"
                wregimpat = 1 : wcodcouv = "00103"
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
                Exit Function
            Case "0413"
                wregimpat = 1 : wcodcouv = "00107"
                traitt42bis = traittgen(wregimpat, t42btyps, wcodcouv, t42bald, t42bacc, t42bdate, t42bpresta, t42bspecia, tauxt42bis, tauxcomt42bis, justt42bis)
                Exit Function
            Case "0414"
                tauxt42bis = 100
                justt42bis = CShort(0)
                traitt42bis = 1
                Exit Function

            Case "0415"
                tauxt42bis = 100
                justt42bis = CShort(5)
                traitt42bis = 1
                Exit Function
            ' An unknown centre also returns -7, so the return code alone cannot tell it apart
            ' from a rejected leading digit.
            Case Else
                tauxt42bis = 0
                justt42bis = 0
                traitt42bis = -7
                Exit Function

        End Select

    End Function

End Module
