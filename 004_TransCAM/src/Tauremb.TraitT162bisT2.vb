' Computes reimbursement rates for several kinds of claim records. Each public function takes a
' care code, a regime, an ALD flag and an act, writes a rate and a justification code into
' by-reference arguments, and returns a Short status. traitt162bis decides everything itself from
' the five-digit form of its code. traitt2 and traitt2bis settle a few regime or specialty cases
' locally and otherwise hand the same arguments to traittgen, sometimes rewriting the regime or
' the code first. The functions share no state, and Option Compare Text makes every string test
' here, such as ALD flags and act codes, case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility

Partial Module Tauremb

    '------------------------------------------------------------------------------------
    ' Fonction de traitement de l'enregistrement T162bis
    '------------------------------------------------------------------------------------


    Public Function traitt162bis(ByRef t162bregimpat, _
                                 ByRef t162btyps, _
                                 ByRef t162bcc, _
                                 ByRef t162bald, _
                                 ByRef t162bacc, _
                                 ByRef t162bdate, _
                                 ByRef t162bpresta, _
                                 ByRef t162bspecia, _
                                 ByRef tauxt162b, _
                                 ByRef justt162b) _
    As Short

        ' These hold the first digit of the padded code, which picks the family, and its last four
        ' digits, which pick the subcase after the jump.
        Dim first As New VB6.FixedLengthString(1)
        Dim last As New VB6.FixedLengthString(4)
        '---- Phase 1 - Assignation des variables

        first.Value = Left(VB6.Format(t162bcc, "00000"), 1)
        ' Padding to five digits turns 1600 into 01600, giving first "0" and last "1600". A
        ' six-digit value is not cut, so 123456 gives "1" and "3456".
        last.Value = Right(VB6.Format(t162bcc, "00000"), 4)

        '---- Phase 2 - Traitement

        Select Case first.Value
            ' Families 1 to 3 need the ALD answer before a rate can be chosen.
            Case "1", "2", "3" '  si CPAM ou non-affiliés
                ' An empty ALD flag only shows a question box. No output is written and the
                ' function returns 0, which is neither the success status nor an error code.
                If t162bald = "" Then
                    MsgBox("Les Soins sont-ils en rapport avec l'ALD ?")
                Else
                    Select Case t162bald
                        ' Under ALD the whole act is paid at 100% with justification 4, whatever
                        ' the last four digits are.
                        Case "O" ' si ALD
                            tauxt162b = 100
                            justt162b = CShort(4)
                            traitt162bis = 1
                        ' Without ALD the code goes through the same subcase table as family 0.
                        Case "N" '  si PEC
                            GoTo dernieretat
                        ' Any flag other than O or N (case ignored) is rejected with status -12
                        ' and zeroed outputs.
                        Case Else
                            tauxt162b = 0
                            justt162b = 0
                            traitt162bis = -12
                    End Select
                End If
            ' Family 0 skips the ALD question entirely.
            Case "0" '  si son propre FR
                GoTo dernieretat
            ' A first digit above 3, as in 51600, is rejected with status -7.
            Case Else
                tauxt162b = 0
                justt162b = 0
                traitt162bis = -7
        End Select
        ' Paths that already set their outputs stop here so they do not fall into the label below;
        ' only the two GoTo jumps reach it.
        Exit Function '---- Sortir s'il est ni des deux premières catégories

' Both family 0 and families 1 to 3 without ALD arrive here; status 1 means a rate was set.
dernieretat:

        '---- Calculer le concerné par la dentaire

        Select Case last.Value
            ' Subcase 1600 takes its rate from the act code, so 01600 with act IKM gives 100% and
            ' 01600 with act C gives 75%.
            Case "1600" '  si FR 1600

                '------ Calculer le taux et la justification par rapport à la nature
                '------ de la prestation

                Select Case t162bpresta '--- si l'occurrence de la prestation...
                    Case "IK", "IKM", "IKS" '---- est IK, IKM ou IKS (soins orthodontiques),
                        tauxt162b = 100      '       on rembourse à 100%
                        justt162b = CShort(0)
                        traitt162bis = 1
                    ' HN gets the rate -1 instead of a percentage, with justification 0 and status
                    ' 1.
                    Case "HN" '--------- si HN (prothèse dentaire)
                        tauxt162b = -1    '   on met une valeur négative
                        justt162b = CShort(0)
                        traitt162bis = 1
                        Exit Function
                    ' Any other act, including an empty one, falls back to 75%.
                    Case Else
                        tauxt162b = 75   '    sinon, on rembourse à 75%
                        justt162b = CShort(0)
                        traitt162bis = 1
                End Select

            ' Subcases 1601 to 1603 are paid at 100% with justification 5, regardless of the act.
            Case "1601", "1602", "1603"
                tauxt162b = 100
                justt162b = CShort(5)
                traitt162bis = 1

            ' Any other last four digits give -7, the same status as an unknown first digit.
            Case Else
                tauxt162b = 0
                justt162b = 0
                traitt162bis = -7
        End Select

    End Function

    '------------------------------------------------------------------------------------
    ' Fonction de traitement de l'enregistrement T2
    '------------------------------------------------------------------------------------


    Public Function traitt2(ByRef t2regimpat, _
                            ByRef t2typs, _
                            ByRef t2cc, _
                            ByRef t2ALD, _
                            ByRef t2acc, _
                            ByRef t2date, _
                            ByRef t2presta, _
                            ByRef t2specia, _
                            ByRef tauxt2, _
                            ByRef tauxcomt2, _
                            ByRef justt2) _
    As Short

        '----- PHASE 1 -  braquage sur SP DENT

        Select Case t2regimpat
            ' Regime 7 is split by specialty before any general processing.
            Case 7 ' si étudiant
                Select Case t2specia
                    ' For specialties 19 and 36, ALD cases go to traittgen with the code's first
                    ' digit replaced by 0, so 10705 becomes 00705.
                    Case 19, 36 ' si c'est l'étudiant santé
                        If t2ALD = "O" Then
                            traitt2 = traittgen(t2regimpat, _
                                                t2typs, _
                                                "0" & Right(t2cc, 4), _
                                                t2ALD, _
                                                t2acc, _
                                                t2date, _
                                                t2presta, _
                                                t2specia, _
                                                tauxt2, _
                                                tauxcomt2, _
                                                justt2)
                        Else
                            ' Without ALD, some codes get a fixed rate here: 0705 and 0713 get
                            ' 100%, 0706 and 0709 get 80%, 0708 gets 0% and 0711 gets 90%. These
                            ' branches set only the rate and justification, leave tauxcomt2
                            ' untouched and return 0, while the traittgen paths return its status.
                            Select Case Right(t2cc, 4)
                                Case "0705", "0713" 'Soins dentaires
                                    tauxt2 = 100
                                    justt2 = 0
                                Case "0706", "0709" 'Frais accessoires
                                    tauxt2 = 80
                                    justt2 = 0
                                Case "0708" '   frais liés aux soins dentaires ...
                                    tauxt2 = 0
                                    justt2 = 0
                                Case "0711"
                                    tauxt2 = 90
                                    justt2 = 0
                                Case Else
                                    traitt2 = traittgen(t2regimpat, _
                                                        t2typs, _
                                                        "0" & Right(t2cc, 4), _
                                                        t2ALD, _
                                                        t2acc, _
                                                        t2date, _
                                                        t2presta, _
                                                        t2specia, _
                                                        tauxt2, _
                                                        tauxcomt2, _
                                                        justt2)
                            End Select
                        End If
                    ' Specialty 1 has its own shorter table. Codes outside it are rewritten with a
                    ' leading 0, as above.
                    Case 1
                        If t2ALD = "O" Then
                            traitt2 = traittgen(t2regimpat, _
                                                t2typs, _
                                                "0" & Right(t2cc, 4), _
                                                t2ALD, _
                                                t2acc, _
                                                t2date, _
                                                t2presta, _
                                                t2specia, _
                                                tauxt2, _
                                                tauxcomt2, _
                                                justt2)
                        Else
                            Select Case Right(t2cc, 4)
                                Case "0711"
                                    tauxt2 = 90
                                    justt2 = 0
                                ' Codes 0713 to 0716 get the rate -1 and, like the other
                                ' fixed-rate branches, return 0.
                                Case "0713", "0714", "0715", "0716"
                                    tauxt2 = -1
                                    justt2 = 0
                                Case Else
                                    traitt2 = traittgen(t2regimpat, _
                                                        t2typs, _
                                                        "0" & Right(t2cc, 4), _
                                                        t2ALD, _
                                                        t2acc, _
                                                        t2date, _
                                                        t2presta, _
                                                        t2specia, _
                                                        tauxt2, _
                                                        tauxcomt2, _
                                                        justt2)
                            End Select
                        End If
                    ' Other regime 7 specialties always go to traittgen with the leading-0 code.
                    Case Else
                        traitt2 = traittgen(t2regimpat, _
                                            t2typs, _
                                            "0" & Right(t2cc, 4), _
                                            t2ALD, _
                                            t2acc, _
                                            t2date, _
                                            t2presta, _
                                            t2specia, _
                                            tauxt2, _
                                            tauxcomt2, _
                                            justt2)
                End Select

            ' These regimes pass to traittgen unchanged, including the code.
            Case 1, 2, 10, 90, 16 ' Appel au réglement général
                traitt2 = traittgen(t2regimpat, _
                                    t2typs, _
                                    t2cc, _
                                    t2ALD, _
                                    t2acc, _
                                    t2date, _
                                    t2presta, _
                                    t2specia, _
                                    tauxt2, _
                                    tauxcomt2, _
                                    justt2)
            ' These regimes are treated as regime 1 but keep the original code. A regime in
            ' neither list matches no case, so the outputs stay as they were and 0 is returned.
            Case 5, 6, 8, 12, 14, 15, 91, 92, 93, 94, 95, 96, 99
                traitt2 = traittgen(1, _
                                    t2typs, _
                                    t2cc, _
                                    t2ALD, _
                                    t2acc, _
                                    t2date, _
                                    t2presta, _
                                    t2specia, _
                                    tauxt2, _
                                    tauxcomt2, _
                                    justt2)
        End Select

    End Function

    '--------------------------------------------------------------------------------------
    ' Fonction de traitement d'un enregistrement t2bis 
    '--------------------------------------------------------------------------------------

    Public Function traitt2bis(ByRef t2bregimpat, _
                          ByRef t2btyps, _
                          ByRef t2bcc, _
                          ByRef t2bALD, _
                          ByRef t2acc, _
                          ByRef t2bdate, _
                          ByRef t2bpresta, _
                          ByRef t2bspecia, _
                          ByRef tauxt2bis, _
                          ByRef tauxcomt2bis, _
                          ByRef justt2bis) As Short

        ' This holds the rewritten five-character code passed to traittgen for the second regime
        ' group.
        Dim isocfa4 As String

        '-- PHASE 2 : braquage sur SP DENT

        Select Case t2bregimpat
            ' Unlike traitt2, regime 7 goes straight to traittgen here, with no specialty table.
            Case 1, 2, 7, 10, 16, 90
                traitt2bis = traittgen(t2bregimpat, _
                                       t2btyps, _
                                       t2bcc, _
                                       t2bALD, _
                                       t2acc, _
                                       t2bdate, _
                                       t2bpresta, _
                                       t2bspecia, _
                                       tauxt2bis, _
                                       tauxcomt2bis, _
                                       justt2bis)
            ' This group is processed as regime 1. A regime outside both lists returns 0 without
            ' touching the outputs.
            Case 5, 6, 8, 12, 14, 15, 91, 92, 93, 94, 95, 96, 99
                ' Any exception raised in this block, including one from traittgen, is caught and
                ' dropped. The function then returns 0 and the outputs are left as they stood.
                Try
                    ' A Nothing code skips traittgen entirely and returns 0.
                    If t2bcc IsNot Nothing Then 'si c'est un 5 soins externes
                        If Len(t2bcc) = 5 Then             'cet.v2.5.6
                            ' The first character and the last two are kept, and 01 is forced in
                            ' the middle, so 30745 becomes 30145.
                            isocfa4 = Mid(t2bcc, 1, 1) & "01" & Mid(t2bcc, 4, 2)
                            traitt2bis = traittgen(1, _
                                                   t2btyps, _
                                                   isocfa4, _
                                                   t2bALD, _
                                                   t2acc, _
                                                   t2bdate, _
                                                   t2bpresta, _
                                                   t2bspecia, _
                                                   tauxt2bis, _
                                                   tauxcomt2bis, _
                                                   justt2bis)
                        Else                               'cet.v3.2.6
                            ' Codes of any other length are passed on unchanged, still as regime
                            ' 1.
                            traitt2bis = traittgen(1, _
                                                   t2btyps, _
                                                   t2bcc, _
                                                   t2bALD, _
                                                   t2acc, _
                                                   t2bdate, _
                                                   t2bpresta, _
                                                   t2bspecia, _
                                                   tauxt2bis, _
                                                   tauxcomt2bis, _
                                                   justt2bis)
                        End If
                    End If
                Catch ex As Exception

                End Try
        End Select

    End Function

End Module
