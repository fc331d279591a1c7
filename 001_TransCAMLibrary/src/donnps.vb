Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module donnps
    Structure situ
        Dim modexe As Short
        Dim sectact As Short

        Dim typidstr As Short
        Dim noidstruc As String
        Dim cleidstruc As Short
        Dim raisocstruc As String

        Dim typidps As Short
        Dim noidps As String
        Dim cleidps As Short

        Dim typidpsr As Short
        Dim noidpsr As String
        Dim cleidpsr As Short

        Dim cconv As Short
        Dim specia As Short
        Dim zontarif As Short
        Dim zonik As Short
        Dim agre1 As Short
        Dim agre2 As Short
        Dim agre3 As Short
        Dim habfse As Short 'habilitation fse
        Dim hablot As Short 'habilitation au transfert des lots by-pass
    End Structure

    Structure profsan

        Dim typident As String  'type d'identifiant utilisé
        '   si ppn(fedindex =application du formal field = 7 char) alors attention k d'abord
        Dim noident As String
        Dim cleident As String

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2), VBFixedString(2)> Dim civil() As Char 'F: feminin: M:masculin: I: inconnu
        Dim nomps As String
        Dim prenomps As String
        Dim situact As situ
    End Structure


    ''' <summary>
    ''' Bounds 0 to 5 give six records.
    ''' </summary>
    Public prosant(5) As profsan
    ''' <summary>
    ''' Returns 0 when the last character matches the modulo 10 key computed over the preceding
    ''' characters, otherwise -1, including for lengths other than 9 or 11.
    ''' </summary>
    Public Function controlecle(ByRef idpr)
        '
        'fonction de controle de la cle du numero d'identification fourni en fonction de la methode de calcul de +
        'la cle ayant servi a creer le numero

        'le numero d'identification fourni comporte 9 positions

        '1- creation de la cle de controle
        Dim i As Object
        Dim cstrcle As String = ""
        Dim total As Short
        'par le modulo 10
        If (Len(idpr) = 9) Or (Len(idpr) = 11) Then
            If Len(idpr) = 9 Then

                For i = 1 To 9
                    If IsNumeric(Mid(idpr, i, 1)) Then
                        cstrcle = cstrcle + Mid(idpr, i, 1)
                    Else
                        Select Case Mid(idpr, i, 1)

                            Case "A"
                                cstrcle = cstrcle + "1"
                            Case "B"
                                cstrcle = cstrcle + "2"
                            Case "C"
                                cstrcle = cstrcle + "3"
                            Case "D"
                                cstrcle = cstrcle + "4"
                            Case "E"
                                cstrcle = cstrcle + "5"
                            Case "F"
                                cstrcle = cstrcle + "6"
                            Case "G"
                                cstrcle = cstrcle + "7"
                            Case "H"
                                cstrcle = cstrcle + "8"
                            Case "I"
                                cstrcle = cstrcle + "9"
                            Case Else
                                controlecle = -1
                                Exit Function

                        End Select
                    End If
                Next i


            Else
                cstrcle = idpr

            End If
            ' Rejects 11-character input holding non-digits; 9-character input holding anything
            ' but digits and A to I was refused above.
            If Not IsNumeric(cstrcle) Then
                controlecle = -1
                Exit Function

            End If
            total = 0

            ' Starts one before the last character, so the key digit itself is never summed;
            ' parity counts from the left, and odd indexes are doubled.
            For i = Len(cstrcle) - 2 To 0 Step -1
                If 2 * Int(i / 2) = i Then
                    total = total + Val(Mid$(cstrcle, i + 1, 1))
                Else

                    If 2 * Val(Mid$(cstrcle, i + 1, 1)) < 10 Then
                        total = total + 2 * Val(Mid$(cstrcle, i + 1, 1))
                    Else
                        ' 1 + 2d differs from the digit sum 2d - 9 by exactly 10, so the last
                        ' digit of total is unchanged; d = 6 gives 13, while the digits of 12 give
                        ' 3.
                        total = total + (1 + 2 * Val(Mid$(cstrcle, i + 1, 1)))
                    End If

                End If

            Next i
            ' The key is 10 minus the last digit of total, cut to one digit so a total ending in 0
            ' gives key 0. Example: 123456782 (or A23456782) sums to 58, key 2, valid.
            If Right(idpr, 1) = Right(VB6.Format(10 - Val(Right(Str(total), 1)), "0"), 1) Then
                controlecle = 0
            Else
                controlecle = -1
            End If
        Else
            'la zone doit comporter 9 ou 11 positions
            controlecle = -1
        End If
    End Function
    ''' <summary>
    ''' Same key rule for exactly nine digits, with no letter mapping; 0 when valid, -1 otherwise.
    ''' </summary>
    Public Function controlecleacct(ByRef idacc) As Object
        'fonction de controle de la cle du numero d'identification fourni en fonction de la methode de calcul de +
        'la cle ayant servi a creer le numero

        'le numero d'identification fourni comporte 9 positions

        '1- creation de la cle de controle
        Dim i As Object
        Dim total As Short
        'par le modulo 10
        If Len(idacc) <> 9 Then
            'la zone doit comporter 9 positions
            controlecleacct = -1
            Exit Function
        End If
        If Not IsNumeric(idacc) Then
            controlecleacct = -1
            Exit Function
        End If
        total = 0
        For i = 7 To 0 Step -1
            If 2 * Int(i / 2) = i Then
                total = total + Val(Mid$(idacc, i + 1, 1))
            Else

                If 2 * Val(Mid$(idacc, i + 1, 1)) < 10 Then
                    total = total + 2 * Val(Mid$(idacc, i + 1, 1))
                Else
                    total = total + (1 + 2 * Val(Mid$(idacc, i + 1, 1)))
                End If


            End If
        Next i

        If Right(idacc, 1) = Right(VB6.Format(10 - Val(Right(Str(total), 1)), "0"), 1) Then
            controlecleacct = 0
        Else

            controlecleacct = -1
        End If

    End Function
    'programme d'application du controle (module professionnel de la fonction service sociale)
    Public Function controlepres(idpr) As Object
        '

        If (Len(idpr) <> 9) And (Len(idpr) <> 11) Then

            ' controlepres = -1 : le noindentifiant de professionnel doit comporter 9 ou 11 positions
            controlepres = -1
            Exit Function
        End If
        ' Only 11-character numbers must be all digits here; 9-character ones pass without a
        ' check, and no key is verified.
        If (Len(idpr) = 11) Then
            If Not IsNumeric(idpr) Then
                controlepres = -1
                Exit Function
            End If

        End If
        '4- on controle si aucune situation active n'a ete determinee
        If structures_publiques_cps.situec = 0 Then
            controlepres = -1
            Exit Function
        End If
        controlepres = 0
        Exit Function
    End Function

End Module
