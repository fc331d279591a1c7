' Uppercases text and strips accents through a 256-entry lookup table. chgconvc fills convc, and
' ucasejc maps each character of its input through ucasejcc, which reads convc. chgconvc must run
' before any conversion, because an unfilled table holds zeros and would turn every character into
' Chr(0).
Option Compare Text
Module mmajus

    ''---------------------------------------------------
    ''Pour effectuer une majuscule sans accent
    ''cette procedure tient compte des militaires, etc
    ''Ne pas oublier de la désaccentuer
    ''Ne traite pas les apostrophes 
    Sub chgconvc()

        Dim i As Short
        ' Codes 0 up to the slash, including space and the control characters, all become a space.
        For i = 0 To Asc("/")
            convc(i) = Asc(" ")
        Next i
        ''traitement des chiffres
        For i = Asc("0") To Asc("9")
            convc(i) = i
        Next i

        ''traitement des ponctuations
        For i = Asc(":") To Asc("@")
            convc(i) = Asc(" ")
        Next i

        ''traitement des majuscules
        For i = Asc("A") To Asc("Z")
            convc(i) = i
        Next i

        ''traitement des ponctuations
        For i = Asc("[") To Asc("`")
            convc(i) = Asc(" ")
        Next i

        ''traitement des minuscules
        For i = Asc("a") To Asc("z")
            ' Lowercase letters shift down 32 to their capitals, so a (97) becomes A (65).
            convc(i) = i - 32
        Next i

        ''traitement des caractéres speciaux
        For i = 123 To 191
            convc(i) = Asc(" ")
        Next i

        ' Codes 192 to 255 fold to an unaccented capital, and the few with no letter equivalent
        ' become a space.
        For i = 192 To 197
            convc(i) = Asc("A")
        Next i
        convc(198) = Asc("A")
        convc(199) = Asc("C")
        convc(200) = Asc("E")
        convc(201) = Asc("E")
        convc(202) = Asc("E")
        convc(203) = Asc("E")
        For i = 204 To 207
            convc(i) = Asc("I")
        Next i

        convc(208) = Asc("D")
        convc(209) = Asc("N")

        For i = 210 To 214
            convc(i) = Asc("O")
        Next i
        convc(215) = Asc(" ")
        convc(216) = Asc("O")
        For i = 217 To 220
            convc(i) = Asc("U")
        Next i

        convc(221) = Asc("Y")
        convc(222) = Asc(" ")
        convc(223) = Asc("B")

        For i = 224 To 230
            convc(i) = Asc("A")
        Next i
        convc(231) = Asc("C")
        For i = 232 To 235
            convc(i) = Asc("E")
        Next i
        For i = 236 To 239
            convc(i) = Asc("I")
        Next i
        convc(240) = Asc("D")
        convc(241) = Asc("N")
        For i = 242 To 246
            convc(i) = Asc("O")
        Next i

        convc(247) = Asc(" ")
        convc(248) = Asc("O")
        For i = 249 To 252
            convc(i) = Asc("U")
        Next i
        convc(253) = Asc("Y")
        convc(254) = Asc(" ")
        convc(255) = Asc("Y")
    End Sub
    Function ucasejc(ByRef entree As Object) As String
        ' The result is built one character at a time, and an empty input returns an empty string.
        ucasejc = ""
        Dim compteur As Integer
        For compteur = 1 To Len(entree)
            ucasejc = ucasejc & ucasejcc(Mid(entree, compteur, 1))
        Next compteur

    End Function
    Function ucasejcc(ByRef sentree As String) As String
        ' The character code indexes convc directly, so it must fall within 0 to 255.
        ucasejcc = Chr(convc(Asc(sentree)))
    End Function
    Public convc(255) As Short

End Module
