' Decides a reimbursement rate and a numeric justification code for a claim line. Each function
' writes its results back through ByRef arguments and returns a Short status. traitt42ter splits a
' coverage code into a leading digit and a four-digit suffix and screens the leading digit. It
' then sets a fixed rate, derives one from the service code and its nomenclature type, or hands
' off to traitsncf42 or traittgen. traitt43, traitt45 and traitt46 each test a flag and, when it
' is "O", set a rate of 100 and return 1; otherwise they return 0 and leave the outputs as they
' were. Option Compare Text makes every string Select Case and comparison here case-insensitive,
' so "o" counts as "O".
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

Partial Module Tauremb

    ''' <summary>
    ''' Returns 1 when a rate was set, -12 when a leading digit of 1 to 3 comes with a t42tald other
    ''' than "N" or "O", and -7 when the leading digit or the suffix is not handled; these rejecting
    ''' paths zero both rate and justification. Example: t42tcc 401 formats to "00401", giving
    ''' leading digit "0" and suffix "0401".
    ''' </summary>
    Function traitt42ter(ByRef t42tregimpat, ByRef t42ttyps, ByRef t42tcc, ByRef t42tald, ByRef t42tacc, ByRef t42tdate, ByRef t42tpresta, ByRef t42tspecia, ByRef tauxt42ter, ByRef tauxcomt42ter, ByRef justt42ter) As Short
        '                           cod5j                capres                                     codpres

        Dim traregterri As New VB6.FixedLengthString(1), tt42acc As New VB6.FixedLengthString(4), cc As String
        Dim t42tpresta1 As String

        ' Zero-padding to five digits means short codes still yield a leading digit; a value of
        ' six or more digits is not padded, so the leading digit is its first digit and the suffix
        ' its last four.
        traregterri.Value = Left(VB6.Format(t42tcc, "00000"), 1)
        tt42acc.Value = Right(VB6.Format(t42tcc, "00000"), 4)

        Select Case traregterri.Value

            ' For leading digits 1 to 3, t42tald decides the path: "O" grants 100 with
            ' justification 4 before the suffix is looked at, "N" falls through to the suffix
            ' dispatch, and empty or any other value rejects with -12.
            Case "1", "2", "3"
                Select Case t42tald
                    Case ""
                        tauxt42ter = 0
                        justt42ter = 0
                        traitt42ter = -12
                        Exit Function
                    Case "O"
                        tauxt42ter = 100
                        justt42ter = CShort(4)
                        traitt42ter = 1
                        Exit Function
                    Case "N"
                    Case Else
                        tauxt42ter = 0
                        justt42ter = 0
                        traitt42ter = -12
                        Exit Function
                End Select
            ' Leading digits 0, 4, 5 and 6 go straight to the suffix dispatch with no t42tald
            ' check.
            Case "0", "4", "5", "6"
            Case Else
                tauxt42ter = 0
                justt42ter = 0
                traitt42ter = -7
                Exit Function
        End Select

        Select Case tt42acc.Value
            Case "0400"
                ' Service codes in this list get 100 outright; any other code is rated by its
                ' nomenclature type, 100 for "LPP" and 75 otherwise, all with justification 0.
                Select Case t42tpresta
                    Case "COR", "OPT", "LUN", "VER", "LEN", "PAU", "FEN", "PHA", "SNG", "POC", "ORP", "ORC", "VEH", "CPH", "UPH", "OPR", "PA", "DVO"
                        tauxt42ter = 100
                        justt42ter = CShort(0)
                        traitt42ter = 1
                        Exit Function
                    Case Else
                        ' The code is passed through a String local and copied back, so whatever
                        ' typenomenclature leaves in that variable replaces the caller's
                        ' t42tpresta.
                        t42tpresta1 = t42tpresta
                        cc = typenomenclature(t42tpresta1)
                        t42tpresta = t42tpresta1
                        Select Case cc
                            Case "LPP"
                                tauxt42ter = 100
                                justt42ter = CShort(0)
                                traitt42ter = 1
                                Exit Function
                            Case Else
                                tauxt42ter = 75
                                justt42ter = CShort(0)
                                traitt42ter = 1
                                Exit Function
                        End Select
                End Select
            Case "0401"
                ' imprime_1032 and speciaprescri100 are module-level flags read here, so they must
                ' be set before this call; only when both are false is the rate delegated to
                ' traitsncf42 with coverage "00100", whose return becomes the status.
                If imprime_1032 = True Then
                    tauxt42ter = 100
                    justt42ter = CShort(0)
                    traitt42ter = 1
                    Exit Function
                Else
                    If speciaprescri100 = True Then
                        tauxt42ter = 100
                        justt42ter = CShort(0)
                        traitt42ter = 1
                        Exit Function
                    Else
                        traitt42ter = traitsncf42("00100", t42ttyps, t42tpresta, tauxt42ter, justt42ter)
                        Exit Function
                    End If
                End If
            Case "0402"
                ' Same rule as suffix 0400, except "B" is also in the fixed 100 list.
                Select Case t42tpresta
                    Case "COR", "OPT", "LUN", "VER", "LEN", "PAU", "FEN", "PHA", "SNG", "POC", "ORP", "ORC", "VEH", "B", "CPH", "UPH", "OPR", "PA", "DVO"
                        tauxt42ter = 100
                        justt42ter = CShort(0)
                        traitt42ter = 1
                        Exit Function
                    Case Else
                        t42tpresta1 = t42tpresta
                        cc = typenomenclature(t42tpresta1)
                        t42tpresta = t42tpresta1
                        Select Case cc
                            Case "LPP"
                                tauxt42ter = 100
                                justt42ter = CShort(0)
                                traitt42ter = 1
                                Exit Function
                            Case Else
                                tauxt42ter = 75
                                justt42ter = CShort(0)
                                traitt42ter = 1
                                Exit Function
                        End Select
                End Select
            Case "0403"
                traitt42ter = traitsncf42("00100", t42ttyps, t42tpresta, tauxt42ter, justt42ter)
                Exit Function
            Case "0404", "0405" 'escompte 100%
                tauxt42ter = 100
                justt42ter = CShort(5)
                traitt42ter = 1
                Exit Function
            Case "0406"
                ' wregimpat and wcodcouv are shared module-level variables overwritten on each
                ' such suffix and then passed to traittgen. Each suffix maps to its own coverage
                ' code: 0406 to 00102, 0407 to 00106, 0408 to 00105, 0409 to 00104, 0412 to 00103
                ' and 0413 to 00107. traittgen's return becomes this function's status.
                wregimpat = 1
                wcodcouv = "00102"
                traitt42ter = traittgen(wregimpat, t42ttyps, wcodcouv, t42tald, t42tacc, t42tdate, t42tpresta, t42tspecia, _
                tauxt42ter, tauxcomt42ter, justt42ter)
                Exit Function
            Case "0407"
                wregimpat = 1
                wcodcouv = "00106"
                traitt42ter = traittgen(wregimpat, t42ttyps, wcodcouv, t42tald, t42tacc, t42tdate, t42tpresta, t42tspecia, _
                tauxt42ter, tauxcomt42ter, justt42ter)
                Exit Function
            Case "0408"
                wregimpat = 1
                wcodcouv = "00105"
                traitt42ter = traittgen(wregimpat, t42ttyps, wcodcouv, t42tald, t42tacc, t42tdate, t42tpresta, t42tspecia, _
                tauxt42ter, tauxcomt42ter, justt42ter)
                Exit Function
            Case "0409"
                wregimpat = 1
                wcodcouv = "00104"
                traitt42ter = traittgen(wregimpat, t42ttyps, wcodcouv, t42tald, t42tacc, t42tdate, t42tpresta, t42tspecia, _
                tauxt42ter, tauxcomt42ter, justt42ter)
                Exit Function
            Case "0410"
                ' All three outcomes carry justification 9: the listed codes get 75, "B" gets 80
                ' and anything else gets 100.
                Select Case t42tpresta
                    Case "AAD", "AAR", "MAC", "MAD", "MX7", "PAN", "PEX", "PH4", "PH7", "PH1"
                        tauxt42ter = 75
                        justt42ter = CShort(9)
                        traitt42ter = 1
                        Exit Function
                    Case "B"
                        tauxt42ter = 80
                        justt42ter = CShort(9)
                        traitt42ter = 1
                        Exit Function
                    Case Else
                        tauxt42ter = 100
                        justt42ter = CShort(9)
                        traitt42ter = 1
                        Exit Function
                End Select
            Case "0411"
                Select Case t42tpresta
                    ' Same rating as suffix 0400, but every outcome carries justification 5
                    ' instead of 0.
                    Case "COR", "OPT", "LUN", "VER", "LEN", "PAU", "FEN", "PHA", "SNG", "POC", "ORP", "ORC", "VEH", "CPH", "UPH", "OPR", "PA", "DVO"
                        tauxt42ter = 100
                        justt42ter = CShort(5)
                        traitt42ter = 1
                        Exit Function
                    Case Else
                        t42tpresta1 = t42tpresta
                        cc = typenomenclature(t42tpresta1)
                        t42tpresta = t42tpresta1
                        Select Case cc
                            Case "LPP"
                                tauxt42ter = 100
                                justt42ter = CShort(5)
                                traitt42ter = 1
                                Exit Function
                            Case Else
                                tauxt42ter = 75
                                justt42ter = CShort(5)
                                traitt42ter = 1
                                Exit Function
                        End Select
                End Select
            Case "0412"
                wregimpat = 1
                wcodcouv = "00103"
                traitt42ter = traittgen(wregimpat, t42ttyps, wcodcouv, t42tald, t42tacc, t42tdate, t42tpresta, t42tspecia, _
                tauxt42ter, tauxcomt42ter, justt42ter)
                Exit Function
            Case "0413"
                wregimpat = 1
                wcodcouv = "00107"
                traitt42ter = traittgen(wregimpat, t42ttyps, wcodcouv, t42tald, t42tacc, t42tdate, t42tpresta, t42tspecia, _
                tauxt42ter, tauxcomt42ter, justt42ter)
                Exit Function
            Case "0414"   'escomptes 100% 
                tauxt42ter = 100
                justt42ter = CShort(0)
                traitt42ter = 1
                Exit Function
            Case "0415"   'escomptes 100% 
                tauxt42ter = 100
                justt42ter = CShort(5)
                traitt42ter = 1
                Exit Function
            ' Suffixes outside 0400 to 0415 are rejected with -7, the same as an unknown leading
            ' digit.
            Case Else
                tauxt42ter = 0
                justt42ter = 0
                traitt42ter = -7
                Exit Function
        End Select
    End Function

    ''' <summary>
    ''' When neither facfse flag is "O" nothing is assigned, so the function returns 0 and tauxt43
    ''' and justt43 keep the caller's values.
    ''' </summary>
    Function traitt43(ByRef t43regimpat, ByRef t43typs, ByRef t43cc, ByRef t43dateremb, ByRef t43presta, ByRef tauxt43, ByRef justt43) As Short

        If facfse.ident.acctfse = "O" Or facfse.ident.matfse = "O" Then
            tauxt43 = 100
            justt43 = CShort(0)
            traitt43 = 1
        Else
        End If
    End Function

    Function traitt45(ByRef t45regimpat, ByRef t45typs, ByRef t45cc, ByRef t45dateremb, ByRef t45presta, ByRef t45actexo, ByRef t45traitexo, ByRef tauxt45, ByRef justt45) As Short

        ' t45actexo takes precedence over t45traitexo. Either one gives 100, and its justification
        ' (1 or 3 respectively) is written only while justt45 is still 0, so a code set earlier by
        ' the caller survives. With neither flag set, the function returns 0 with outputs
        ' untouched.
        If t45actexo = "O" Then
            tauxt45 = 100
            If justt45 = 0 Then
                justt45 = CShort(1)
            End If
            traitt45 = 1
        Else
            If t45traitexo = "O" Then
                tauxt45 = 100
                If justt45 = 0 Then
                    justt45 = CShort(3)
                End If
                traitt45 = 1
            Else
            End If
        End If
    End Function

    Function traitt46(ByRef t46regimpat, ByRef t46typs, ByRef t46cc, ByRef t46dateremb, ByRef datnaist46, ByRef t46presta, ByRef t46trentej, ByRef tauxt46, ByRef justt46) As Short

        ' Unlike traitt45, justification 3 is written unconditionally here, replacing any earlier
        ' value; without the flag the function returns 0 and leaves the outputs alone.
        If t46trentej = "O" Then
            tauxt46 = 100
            justt46 = CShort(3)
            traitt46 = 1
        Else
        End If
    End Function

End Module
