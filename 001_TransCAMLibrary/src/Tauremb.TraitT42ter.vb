' Works out a reimbursement rate and a justification code for a claim line. traitt42ter pads the
' coverage code to five digits and splits it into a type digit and a four-digit sub-code. It then
' checks the type digit and the t42tald flag, and picks a rate from the sub-code and the benefit
' code. Some sub-codes hand the work to traitsncf42, or to traittgen through the module fields
' wregimpat and wcodcouv. traitt43 and traitt45 only force a 100 rate from yes/no flags. Each
' function returns 1 when it sets a rate, 0 when it does not apply, and -7 or -12 on rejected
' input.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Module Tauremb
    

    ''' <summary>
    ''' All outputs go back through ByRef parameters (tauxt42ter, justt42ter, and tauxcomt42ter only
    ''' on the traittgen branches), and the return value is the status. With Option Strict Off,
    ''' these Object parameters are compared to strings by late binding.
    ''' </summary>
    Function traitt42ter(ByRef t42tregimpat As Object, ByRef t42ttyps As Object, ByRef t42tcc As Object, ByRef t42tald As Object, ByRef t42tacc As Object, ByRef t42tdate As Object, ByRef t42tpresta As Object, ByRef t42tspecia As Object, ByRef tauxt42ter As Object, ByRef tauxcomt42ter As Object, ByRef justt42ter As Object) As Short
        Dim chtyp As New VB6.FixedLengthString(1)
        Dim cht42tcod4 As New VB6.FixedLengthString(4)
        ' Format pads to at least five digits. For example 400 becomes "00400", so chtyp is "0"
        ' and the sub-code is "0400" (optique). A value longer than five digits keeps its first
        ' character as the type and its last four as the sub-code.
        chtyp.Value = Left(Format(t42tcc, "00000"), 1)
        cht42tcod4.Value = Right(Format(t42tcc, "00000"), 4)
        ' Only type digits 0 to 6 are accepted. Any other first character, including 7, 8 or 9,
        ' zeroes the outputs and returns -7.
        Select Case chtyp.Value
            Case "1", "2", "3", "0", "4", "5", "6"
                'bonne typol
            Case Else
                tauxt42ter = 0
                justt42ter = 0
                traitt42ter = -7
                Exit Function
        End Select
        ' The flag must be exactly "O" or "N". Empty or any other value returns -12. "O" returns
        ' 100 with justification 4 before the sub-code is looked at, so even an unknown sub-code
        ' succeeds in that case.
        Select Case t42tald
            Case ""
                tauxt42ter = 0
                justt42ter = 0
                traitt42ter = -12
                Exit Function
            Case "O" 'hospi public
                tauxt42ter = 100
                justt42ter = CShort(4)
                traitt42ter = 1
                Exit Function
            Case "N" 'hospi non public
                'traitement generique
            Case Else
                tauxt42ter = 0
                justt42ter = 0
                traitt42ter = -12
                Exit Function
        End Select
        ' Only "N" reaches this point. An unmatched sub-code ends in Case Else with -7.
        Select Case cht42tcod4.Value
            Case "0400" 'optique
                ' The listed benefit codes get 100 at once. Any other code is classified by
                ' donfds.typenomenclature: "LPP" gives 100 and anything else gives 75, always with
                ' justification 0.
                Select Case t42tpresta
                    Case "COR", "OPT", "LUN", "VER", "LEN", "PAU", "FEN", "PHA", "SNG", "POC", "ORP", "ORC", "VEH", "CPH", "UPH", "OPR", "PA", "DVO" 'Lunettes generales, verres et monture
                        tauxt42ter = 100
                        justt42ter = CShort(0)
                        traitt42ter = 1
                        Exit Function
                End Select
                Select Case donfds.typenomenclature(t42tpresta)
                    Case "LPP"
                        tauxt42ter = 100
                        justt42ter = CShort(0)
                        traitt42ter = 1
                    Case Else
                        tauxt42ter = 75
                        justt42ter = CShort(0)
                        traitt42ter = 1
                End Select
                Exit Function
            Case "0401" 'optam
                ' imprime_1032 and speciaprescri100 are flags that are not passed in. Either one
                ' forces 100, and imprime_1032 is tested first. Otherwise traitsncf42 with
                ' coverage "00100" fills the rate, the justification and the return code.
                If imprime_1032 = True Then
                    tauxt42ter = 100
                    justt42ter = CShort(0)
                    traitt42ter = 1
                    Exit Function
                End If

                If speciaprescri100 = True Then
                    tauxt42ter = 100
                    justt42ter = CShort(0)
                    traitt42ter = 1
                    Exit Function
                End If

                traitt42ter = traitsncf42("00100", t42ttyps, t42tpresta, tauxt42ter, justt42ter)
            Case "0402" 'audio
                Select Case t42tpresta
                    ' The same rule as optique, except "B" is also in the direct 100 list.
                    Case "COR", "OPT", "LUN", "VER", "LEN", "PAU", "FEN", "PHA", "SNG", "POC", "ORP", "ORC", "VEH", "B", "CPH", "UPH", "OPR", "PA", "DVO"
                        tauxt42ter = 100
                        justt42ter = CShort(0)
                        traitt42ter = 1
                        Exit Function
                End Select
                Select Case donfds.typenomenclature(t42tpresta)
                    Case "LPP"
                        tauxt42ter = 100
                        justt42ter = CShort(0)
                        traitt42ter = 1
                    Case Else
                        tauxt42ter = 75
                        justt42ter = CShort(0)
                        traitt42ter = 1
                End Select

                Exit Function
            Case "0403" 'appareillage
                ' The rate, justification and status all come from traitsncf42, using the same
                ' "00100" coverage code as the optam fallback.
                traitt42ter = traitsncf42("00100", t42ttyps, t42tpresta, tauxt42ter, justt42ter)
            ' This gives a flat 100 with justification 5, whatever the benefit code.
            Case "0404", "0405" 'cure thermale, insuline et consommables diabete
                tauxt42ter = 100
                justt42ter = CShort(5)
                traitt42ter = 1
            Case "0406"
                ' The regime is forced to 1 instead of using t42tregimpat, and the sub-code is
                ' mapped to a coverage code for traittgen. The mapping is 0406 to 00102, 0407 to
                ' 00106, 0408 to 00105, 0409 to 00104, 0412 to 00103 and 0413 to 00107. Because
                ' wregimpat and wcodcouv are module-level, their values remain after the call.
                wregimpat = 1
                wcodcouv = "00102"
                traitt42ter = traittgen(wregimpat,
                                             t42ttyps,
                                             wcodcouv,
                                             t42tald,
                                             t42tacc,
                                             t42tdate,
                                             t42tpresta,
                                             t42tspecia,
                                             tauxt42ter,
                                             tauxcomt42ter,
                                             justt42ter)
            Case "0407"
                wregimpat = 1
                wcodcouv = "00106"
                traitt42ter = traittgen(wregimpat,
                                             t42ttyps,
                                             wcodcouv,
                                             t42tald,
                                             t42tacc,
                                             t42tdate,
                                             t42tpresta,
                                             t42tspecia,
                                             tauxt42ter,
                                             tauxcomt42ter,
                                             justt42ter)
            Case "0408"
                wregimpat = 1
                wcodcouv = "00105"
                traitt42ter = traittgen(wregimpat,
                                             t42ttyps,
                                             wcodcouv,
                                             t42tald,
                                             t42tacc,
                                             t42tdate,
                                             t42tpresta,
                                             t42tspecia,
                                             tauxt42ter,
                                             tauxcomt42ter,
                                             justt42ter)
            Case "0409"
                wregimpat = 1
                wcodcouv = "00104"
                traitt42ter = traittgen(wregimpat,
                                             t42ttyps,
                                             wcodcouv,
                                             t42tald,
                                             t42tacc,
                                             t42tdate,
                                             t42tpresta,
                                             t42tspecia,
                                             tauxt42ter,
                                             tauxcomt42ter,
                                             justt42ter)
            Case "0410"

                ' Justification is always 9 here. The listed codes get 75, "B" gets 80, and every
                ' other code, even an empty one, gets 100.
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

            Case "0411" 'thrombo
                ' This is the optique rule with justification 5 instead of 0. Listed codes and
                ' "LPP" nomenclature give 100, anything else gives 75.
                Select Case t42tpresta
                    Case "COR", "OPT", "LUN", "VER", "LEN", "PAU", "FEN", "PHA", "SNG", "POC", "ORP", "ORC", "VEH", "CPH", "UPH", "OPR", "PA", "DVO" 'generale, verre et monture
                        tauxt42ter = 100
                        justt42ter = CShort(5)
                        traitt42ter = 1
                        Exit Function
                End Select
                Select Case donfds.typenomenclature(t42tpresta)
                    Case "LPP"
                        tauxt42ter = 100
                        justt42ter = CShort(5)
                        traitt42ter = 1
                    Case Else
                        tauxt42ter = 75
                        justt42ter = CShort(5)
                        traitt42ter = 1
                End Select
            Case "0412" 'appareillage
                wregimpat = 1
                wcodcouv = "00103"
                ' traittgen receives the original t42tald, t42tacc, t42tdate, t42tpresta and
                ' t42tspecia unchanged, and writes the rate, the complementary rate and the
                ' justification back directly.
                traitt42ter = traittgen(wregimpat,
                                             t42ttyps,
                                             wcodcouv,
                                             t42tald,
                                             t42tacc,
                                             t42tdate,
                                             t42tpresta,
                                             t42tspecia,
                                             tauxt42ter,
                                             tauxcomt42ter,
                                             justt42ter)
            Case "0413" 'divers
                wregimpat = 1
                wcodcouv = "00107"
                traitt42ter = traittgen(wregimpat,
                                             t42ttyps,
                                             wcodcouv,
                                             t42tald,
                                             t42tacc,
                                             t42tdate,
                                             t42tpresta,
                                             t42tspecia,
                                             tauxt42ter,
                                             tauxcomt42ter,
                                             justt42ter)
            Case "0414" 'appareillage
                ' This gives a flat 100 with justification 0, whatever the benefit code.
                tauxt42ter = 100
                justt42ter = CShort(0)
                traitt42ter = 1
            Case "0415" 'neuro 
                ' This gives a flat 100 with justification 5, whatever the benefit code.
                tauxt42ter = 100
                justt42ter = CShort(5)
                traitt42ter = 1
            Case Else
                ' An unknown sub-code clears the rate and the justification, so the caller does
                ' not see values left from an earlier branch.
                tauxt42ter = 0
                justt42ter = 0
                traitt42ter = -7
        End Select
    End Function

    ''' <summary>
    ''' The result depends only on the two facfse.ident flags. If either one is "O", the function
    ''' sets 100 with justification 0 and returns 1. Otherwise it returns 0 and leaves tauxt43 and
    ''' justt43 exactly as the caller passed them.
    ''' </summary>
    Function traitt43(ByRef t43regimpat As Object, ByRef t43typs As Object, ByRef t43cc As Object, ByRef t43dateremb As Object, ByRef t43presta As Object, ByRef tauxt43 As Object, ByRef justt43 As Object) As Short
        If facfse.ident.acctfse = "O" Or facfse.ident.matfse = "O" Then
            tauxt43 = 100
            justt43 = CShort(0)
            traitt43 = 1
        Else
            traitt43 = 0
        End If
    End Function

    Function traitt45(ByRef t45regimpat As Object, ByRef t45typs As Object, ByRef t45cc As Object, ByRef t45dateremb As Object, ByRef t45presta As Object, ByRef t45actexo As Object, ByRef t45traitexo As Object, ByRef tauxt45 As Object, ByRef justt45 As Object) As Short
        ' The act exemption is tested before the treatment exemption, so when both are "O" the
        ' default justification is 1.
        If t45actexo = "O" Then
            tauxt45 = 100
            ' A justification the caller already set is kept. For example, an incoming justt45 of
            ' 4 with t45actexo "O" gives rate 100 and justification 4. Only an incoming 0 is
            ' replaced, by 1 here or by 3 in the treatment branch.
            If justt45 = 0 Then justt45 = CShort(1)
            traitt45 = 1
        ElseIf t45traitexo = "O" Then
            tauxt45 = 100
            If justt45 = 0 Then justt45 = CShort(3)
            traitt45 = 1
        Else
            ' When neither flag is "O", the rate and the justification are not touched.
            traitt45 = 0
        End If
    End Function


End Module
