''' <summary>
''' Fills convc, a 256-entry table indexed by character code: each code maps to an uppercase
''' unaccented letter or digit, or to 32 for characters treated as non-significant. chgconvc must
''' run before convc is read, since until then every entry is 0.
''' </summary>
Module mmajus
    Public convc(255) As Short


    ' conversion des lettres de A...Z en retirant accents et autre caracteres speciaux
    Public Sub chgconvc()
        Dim i As Short
        ' les caracteres non significatifs
        For i = 0 To 47
            convc(i) = 32
        Next i
        ' Digits and uppercase letters map to themselves.
        For i = 48 To 57
            convc(i) = i
        Next
        For i = 58 To 64
            convc(i) = 32
        Next i
        For i = 65 To 90
            convc(i) = i
        Next
        For i = 91 To 96
            convc(i) = 32
        Next i
        ' Lowercase letters shift down by 32 to their uppercase code, e.g. 97 becomes 65.
        For i = 97 To 122
            convc(i) = i - 32
        Next
        For i = 123 To 191
            convc(i) = 32
        Next
        For i = 192 To 197
            convc(i) = 65
        Next
        convc(198) = 65
        convc(199) = 67
        convc(200) = 69
        convc(201) = 69
        convc(202) = 69
        convc(203) = 69
        For i = 204 To 207
            convc(i) = 73
        Next
        convc(208) = 68
        convc(209) = 78
        For i = 210 To 214
            convc(i) = 79
        Next
        ' A few codes inside the accented ranges map to 32, the same as punctuation.
        convc(215) = 32
        convc(216) = 79
        For i = 217 To 220
            convc(i) = 85
        Next
        convc(221) = 89
        convc(222) = 32
        convc(223) = 66
        For i = 224 To 230
            convc(i) = 65
        Next
        convc(231) = 67
        For i = 232 To 235
            convc(i) = 69
        Next
        For i = 236 To 239
            convc(i) = 73
        Next
        convc(240) = 68
        convc(241) = 78
        For i = 242 To 246
            convc(i) = 79
        Next
        convc(247) = 32
        convc(248) = 79
        For i = 249 To 252
            convc(i) = 85
        Next
        convc(253) = 89
        convc(254) = 32
        convc(255) = 89
    End Sub
End Module
