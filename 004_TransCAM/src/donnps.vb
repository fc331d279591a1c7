Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module donnps
#Region "Définition des variables et tableaux"
    Public Structure profsan
        Dim typident As String
        Dim noident As String
        Dim cleident As String
        ''' <summary>
        ''' The declaration allocates no array, so civil is Nothing until it is assigned.
        ''' </summary>
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> Public civil() As Char
        Dim nomps As String
        Dim prenomps As String
        Dim situact As situ

    End Structure

    Public Structure situ
        Dim modexe As Short         'Mode exercice = 0 pour le code provisoir=true, 1 pour le Mode réel
        Dim sectact As Short        'Section active 
        Dim typidstr As Short       'Structure 
        Dim noidstruc As String
        Dim cleidstruc As Short
        Dim raisocstruc As String
        Dim typidps As Short        'professionnel de santé 
        Dim noidps As String
        Dim cleidps As Short
        Dim typidpsr As Short       'professionnel de santé remplaçant 
        Dim noidpsr As String
        Dim cleidpsr As Short
        Dim cconv As Short          'conventionnel 
        Dim specia As Short         'spécialité 
        Dim zontarif As Short       'Zone tarifaire du PS
        Dim zonik As Short          'Zone tarifaire des indemnités kilométriques du PS
        Dim agre1 As Short          'Affiliation étudiante 
        Dim agre2 As Short          'Affiliation Etablissement de soins 
        Dim agre3 As Short          'maternité 
        Dim habfse As Short         'habitant SAS 
        Dim hablot As Short         'habitant lot 


    End Structure
    ''' <summary>
    ''' Indexes run from 0 to 5, which gives six entries.
    ''' </summary>
    Public prosant(5) As profsan

#End Region
#Region "Contrôle de clé de la matricule d'un PS"
    Public Function controlecle(ByRef idpr) As Object
        '******************************************************************************************
        ' Procedure de contrôle de la clé dans une matricule professionnel
        ' Valeurs retournées :
        '                      -1 -> Non conforme
        '******************************************************************************************

        Dim i As Object, clepat As Short

        Dim Newidpr As String
        Newidpr = ""


        'Initialisation de l'indicateur de clé
        clepat = 0

        'Test de la validité de la matricule
        If Len(idpr) <> 9 And Len(idpr) <> 11 Then
            controlecle = -1
            Exit Function
        End If


        '--- Si matricule type lettre -> type numerique

        If Len(idpr) = 9 Then
            ' Under Option Compare Text, lowercase a to i match too. Any other character
            ' makes the number non conforming.
            For i = 1 To 9
                If IsNumeric(Mid(idpr, i, 1)) Then
                    Newidpr = Newidpr & Mid(idpr, i, 1)
                Else
                    Select Case Mid(idpr, i, 1)
                        Case "A"
                            Newidpr = Newidpr & "1"
                        Case "B"
                            Newidpr = Newidpr & "2"
                        Case "C"
                            Newidpr = Newidpr & "3"
                        Case "D"
                            Newidpr = Newidpr & "4"
                        Case "E"
                            Newidpr = Newidpr & "5"
                        Case "F"
                            Newidpr = Newidpr & "6"
                        Case "G"
                            Newidpr = Newidpr & "7"
                        Case "H"
                            Newidpr = Newidpr & "8"
                        Case "I"
                            Newidpr = Newidpr & "9"
                        Case Else
                            controlecle = -1
                            Exit Function
                    End Select
                End If
            Next
        Else
            Newidpr = idpr
        End If
        ' In the 11-character form no letters are mapped, so any letter fails here.
        If Not (IsNumeric(Newidpr)) Then
            controlecle = -1
            Exit Function
        End If

        'Algorythme de contrôle
        For i = Len(Newidpr) - 2 To 0 Step -1
            ' An even 0-based i is an odd 1-based position (1, 3, 5…), which is added as is, while
            ' positions 2, 4… are doubled. Starting at Len-2 leaves the last character, the check
            ' digit, out of the sum.
            If ((Int(i / 2)) * 2) = i Then
                clepat = clepat + Val((Mid(Newidpr, i + 1, 1)))
            Else
                If 2 * Val((Mid(Newidpr, i + 1, 1))) < 10 Then
                    clepat = clepat + 2 * Val((Mid(Newidpr, i + 1, 1)))
                Else
                    ' Adding 1 + 2d rather than the digit sum 2d - 9 differs by exactly 10. Only
                    ' the last digit of clepat is used, so the result matches the Luhn sum. For d
                    ' = 7 this adds 15 instead of 6.
                    clepat = clepat + 1 + 2 * Val((Mid(Newidpr, i + 1, 1)))
                End If
            End If
        Next

        ' The expected digit is 10 minus the last digit of the sum, with 10 wrapping to "0": a sum
        ' of 37 gives "3" and a sum of 40 gives "0". It is compared with the last character of
        ' idpr as given, so a letter there never matches.
        If Right(idpr, 1) = Microsoft.VisualBasic.Right(VB6.Format(10 - Val(Microsoft.VisualBasic.Right(Str(clepat), 1)), "0"), 1) Then
            controlecle = 0
        Else
            controlecle = -1

        End If

    End Function
    Public Function controlecleacct(ByRef idacc) As Object
        '******************************************************************************************
        ' Procedure de contrôle de la clé dans une matricule accessoire
        ' Valeurs retournées :
        '                      -1 -> Non conforme
        '******************************************************************************************

        Dim i As Object, clepat As Short

        'Initialisation de l'indicateur de clé
        clepat = 0

        'Test de la validité de la matricule
        If Len(idacc) <> 9 Then
            controlecleacct = -1
            Exit Function
        End If

        If Not (IsNumeric((idacc))) Then
            controlecleacct = -1
            Exit Function
        End If
        'Algorythme de contrôle
        For i = 7 To 0 Step -1
            If ((Int(i / 2)) * 2) = i Then
                clepat = clepat + Val((Mid(idacc, i + 1, 1)))
            Else
                If 2 * Val((Mid(idacc, i + 1, 1))) < 10 Then
                    clepat = clepat + 2 * Val((Mid(idacc, i + 1, 1)))
                Else
                    clepat = clepat + 1 + 2 * Val((Mid(idacc, i + 1, 1)))
                End If
            End If
        Next

        If Right(idacc, 1) = Microsoft.VisualBasic.Right(VB6.Format(10 - Val(Microsoft.VisualBasic.Right(Str(clepat), 1)), "0"), 1) Then
            controlecleacct = 0
        Else
            controlecleacct = -1

        End If

    End Function
    Public Function controlepres(ByRef idpr) As Object
        '******************************************************************************************
        ' Procedure de contrôle de la conformité de la présentation de la carte
        ' Valeurs retournées :
        '                      -1 -> Non conforme
        '******************************************************************************************

        If Len(idpr) <> 9 And Len(idpr) <> 11 Then
            controlepres = -1
            Exit Function
        End If
        ' Nine-character numbers may hold letters here, and the check digit is not verified.
        If Len(idpr) = 11 Then
            If Not (IsNumeric(idpr)) Then
                controlepres = -1
                Exit Function
            End If
        End If
        ' Even a well-formed number is rejected while situec is 0.
        If situec = 0 Then
            controlepres = -1
            Exit Function
        End If

        controlepres = 0

    End Function
#End Region

End Module
