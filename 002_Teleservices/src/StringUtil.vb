Option Compare Text

Imports System.Reflection

Public Module StringUtil

    ''' <summary>
    ''' Any nonzero value switches formatel on; at zero, formatel returns its argument untouched,
    ''' spaces included.
    ''' </summary>
    Public vformatel As Short
    ''' <summary>
    ''' First character of the cursor header that Extr puts in front of a string; Extr takes any
    ''' string starting with it as already prefixed, so raw text given to Extr should start with its
    ''' own separator instead.
    ''' </summary>
    Public SepExtr As String = " "
    ''' <summary>
    ''' Marks a packed error message: AjouteLibelleErreurPrecedent starts its result with it and
    ''' separates the fields with it, and ExtrLibelleErreur and AjouteLibelleErreurPrecedent
    ''' recognise a packed message by this leading character.
    ''' </summary>
    Public sep0 As String = "¤"                 'doit être de la même longueur que SepExtr
    Public Sep1 As String = " "
    Public Sep2 As String = " "
    Public Sep3 As String = " "
    Public Sep4 As String = " "
    Public Sep5 As String = " "
    ''' <summary>
    ''' Left unset here; VerifSepDeci replaces AutreSepDeci by SepDeci, and while AutreSepDeci is
    ''' empty it returns its input unchanged.
    ''' </summary>
    Public SepDeci As String
    Public AutreSepDeci As String




    '*****************  fonction transformant une entrée en majuscule
    Public Function ucasejc(ByRef entree As String) As String
        ucasejc = ""
        ' Builds the result one character at a time, passing each character code through convc and
        ' back through Chr, so the output has one character per input character.
        For i = 1 To Len(entree)
            ucasejc = ucasejc & Chr(convc(Asc(Mid(entree, i, 1))))
        Next i
    End Function


    Public Function delspace(ByVal memotext As String) As String
        Dim i As Integer
        Dim vchaine As String
        vchaine = ""
        ' Runs one step past the end, where Mid returns an empty string, so that step appends
        ' nothing. Only the space character is removed; tabs and line breaks are kept.
        For i = 1 To val(Len(memotext)) + 1
            If Mid(memotext, i, 1) <> " " Then vchaine = vchaine & Mid(memotext, i, 1)
        Next
        delspace = vchaine
    End Function

    Public Function formatel(ByVal vtel As String) As String

        If vformatel Then
            Dim stel As String
            ' Spaces are removed before the length is checked, so "01 23 45 67 89" and
            ' "0123456789" both reach the length-10 case.
            stel = delspace(Trim(vtel))
            ' Each length picks a fixed grouping, mostly pairs of digits; for example, length 10
            ' gives "01 23 45 67 89" and length 8 gives "12 34 56 78".
            Select Case Len(Trim(stel))
                Case 8
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 2) & " " & stel.Substring(6, 2)
                Case 10
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 2) & " " & stel.Substring(6, 2) & " " & stel.Substring(8, 2)
                Case 11
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 1) & " " & stel.Substring(3, 2) & " " & stel.Substring(5, 2) & " " & stel.Substring(7, 2) & " " & stel.Substring(9, 2)
                Case 12
                    ' A leading plus keeps three characters together, so "+33123456789" becomes
                    ' "+33 1 23 45 67 89"; any other 12-character value is cut into six pairs.
                    If Left(stel, 1) = "+" Then
                        vtel = stel.Substring(0, 3) & " " & stel.Substring(3, 1) & " " & stel.Substring(4, 2) & " " & stel.Substring(6, 2) & " " & stel.Substring(8, 2) & " " & stel.Substring(10, 2)
                    Else
                        vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 2) & " " & stel.Substring(6, 2) & " " & stel.Substring(8, 2) & " " & stel.Substring(10, 2)
                    End If
                Case 13
                    ' From 13 to 18 characters, the third group grows from 3 to 8 characters while
                    ' the other groups stay as pairs; for example, 13 characters give groups of 2,
                    ' 2, 3, 2, 2 and 2.
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 3) & " " & stel.Substring(7, 2) & " " & stel.Substring(9, 2) & " " & stel.Substring(11, 2)
                Case 14
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 4) & " " & stel.Substring(8, 2) & " " & stel.Substring(10, 2) & " " & stel.Substring(12, 2)
                Case 15
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 5) & " " & stel.Substring(9, 2) & " " & stel.Substring(11, 2) & " " & stel.Substring(13, 2)
                Case 16
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 6) & " " & stel.Substring(10, 2) & " " & stel.Substring(12, 2) & " " & stel.Substring(14, 2)
                Case 17
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 7) & " " & stel.Substring(11, 2) & " " & stel.Substring(13, 2) & " " & stel.Substring(15, 2)
                Case 18
                    vtel = stel.Substring(0, 2) & " " & stel.Substring(2, 2) & " " & stel.Substring(4, 8) & " " & stel.Substring(12, 2) & " " & stel.Substring(14, 2) & " " & stel.Substring(16, 2)
                Case Else
                    ' Lengths other than 8 and 10 to 18 only sound a beep, and vtel is then
                    ' returned as received, untrimmed and with its spaces.
                    Beep()
            End Select
        End If
        formatel = vtel
    End Function



    Public Function EffaceAccent(ByVal s As String) As String
        Dim i As Short
        Dim ch As Short
        EffaceAccent = ""
        ' Characters are handled by code: codes up to 191 are copied as they are, and each higher
        ' code is replaced by a base letter according to its range.
        For i = 1 To Len(s)
            ch = Asc(Mid(s, i, 1))
            If ch > 191 Then
                Select Case ch
                    ' For example, code 233 falls in 232 To 235 and comes out as "e", and 223
                    ' comes out as "B".
                    Case 192 To 198
                        ch = Asc("A")
                    Case 224 To 230
                        ch = Asc("a")
                    Case 199
                        ch = Asc("C")
                    Case 231
                        ch = Asc("c")
                    Case 200 To 203
                        ch = Asc("E")
                    Case 232 To 235
                        ch = Asc("e")
                    Case 204 To 207
                        ch = Asc("I")
                    Case 236 To 239
                        ch = Asc("i")
                    Case 208
                        ch = Asc("D")
                    Case 240
                        ch = Asc("d")
                    Case 209
                        ch = Asc("N")
                    Case 241
                        ch = Asc("n")
                    Case 210 To 214, 216
                        ch = Asc("O")
                    Case 242 To 246, 248
                        ch = Asc("o")
                    Case 217 To 220
                        ch = Asc("U")
                    Case 249 To 252
                        ch = Asc("u")
                    Case 221
                        ch = Asc("Y")
                    Case 253, 255
                        ch = Asc("y")
                    Case 223
                        ch = Asc("B")
                    Case Else
                        ' Codes above 191 with no case, such as 215, 222, 247 and 254, become
                        ' character 20 rather than being dropped, so the output keeps the input's
                        ' length.
                        ch = 20
                End Select
            End If
            EffaceAccent = EffaceAccent & Chr(ch)
        Next i
    End Function

    '******************** Extraction du nième champs

    Public Function ExtrBool(ByRef s As String, Optional ByRef NbChaineSautee As Short = 0) As Boolean
        Dim s1 As String

        ' The field is trimmed and compared without regard to case, so " TRUE ", "Vrai" and "-1"
        ' all give True; an empty or missing field gives False.
        s1 = Trim(Extr(s, NbChaineSautee))
        If s1.ToLower = "vrai" Or s1.ToLower = "true" Or s1 = "-1" Then
            ExtrBool = True
        Else
            ExtrBool = False
        End If
    End Function

    Public Function ExtrNum(ByRef s As String, Optional ByRef NbChaineSautee As Short = 0) As Object
        Dim s1 As String

        ' The cursor in s always advances, even when the field turns out not to be numeric.
        s1 = Extr(s, NbChaineSautee)
        ExtrNum = 0
        ' A failing conversion, such as an out-of-range value, leaves the result at 0 instead of
        ' raising; non-numeric and empty fields also give 0, and numeric ones come back as a
        ' Double held in an Object.
        On Error Resume Next
        If s1 <> "" Then
            If IsNumeric(s1) Then
                ExtrNum = CDbl(s1)
            End If
        End If
    End Function


    ''' <summary>
    ''' Reads fields one by one from s and keeps its cursor inside s itself. After the first call, s
    ''' holds SepExtr, a five-digit position, the separator and the data, and the separator is the
    ''' first character of the original text. For example, "¤ab¤cd¤" becomes " 00007¤ab¤cd¤". The
    ''' first call returns "ab" and stores 00010, the second returns "cd" and stores 00013, and
    ''' later calls return "" because the position has reached the end.
    ''' </summary>
    Public Function Extr(ByRef s As String, Optional ByRef NbChaineSautee As Short = 0) As String
        Dim i As Short
        Dim j, p As Integer
        Dim SC As String
        If Left(s, 1) <> SepExtr Then
            ' An empty string becomes two separators, so the first call returns "" and every later
            ' call also returns "".
            If Len(s) = 0 Then s = sep0 & sep0
            s = SepExtr & "00007" & s
        End If
        ' Skipping works through recursive calls that consume and discard the first NbChaineSautee
        ' fields, each one moving the stored cursor forward.
        For i = 1 To NbChaineSautee
            Extr = Extr(s)
        Next i
        SC = Mid(s, 7, 1)
        ' The cursor is the 1-based position of the last separator consumed, read from characters
        ' 2 to 6.
        p = Val(Mid(s, 2, 5))
        If p < Len(s) Then
            j = InStr(p + 1, s, SC)
            ' When the last field has no closing separator, one is appended to s, so the field is
            ' returned whole and the cursor lands on the end.
            If j = 0 Then
                s = s & SC
                j = Len(s)
            End If
            Extr = Mid(s, p + 1, j - p - 1)
            p = j
        Else
            Extr = ""
        End If
        ' The cursor is written back with five digits, which keeps the header seven characters
        ' long for positions up to 99999; s must be passed by reference so that the next call can
        ' continue from here.
        s = SepExtr & p.ToString("0000#") & Mid(s, 7)
    End Function

    Public Function MiseEnFormeChaine(ByVal Chaine As String, ByRef NbBlancPourRetrait As Short) As String
        Dim i, j As Short
        Dim souschaine(0) As String
        Dim s1 As String
        s1 = Chaine
Deb:
        souschaine(UBound(souschaine)) = s1
        ' Splits only on the CR LF pair, so a lone line feed stays inside a line. Each pass
        ' through Deb stores the current line and grows the array by one.
        j = InStr(s1, vbCrLf)
        If j <> 0 Then
            souschaine(UBound(souschaine)) = Left(s1, j - 1)
            ReDim Preserve souschaine(UBound(souschaine) + 1)
            s1 = Mid(s1, j + 2)
            GoTo Deb
        End If
        MiseEnFormeChaine = ""
        For i = 0 To UBound(souschaine)
            If i > 0 Then MiseEnFormeChaine = MiseEnFormeChaine & vbCrLf
            ' Every line gets the same number of leading spaces, including an empty last line left
            ' by a trailing CR LF; for example, "a" CR LF "b" with 2 gives "  a" CR LF "  b".
            MiseEnFormeChaine = MiseEnFormeChaine & Space(NbBlancPourRetrait) & souschaine(i)
        Next i
    End Function

    Public Function ExtrLibelleErreur(ByVal LibelleErreur As String) As String
        ' A packed message from AjouteLibelleErreurPrecedent yields its first field, the text,
        ' without the indentation numbers; any other string comes back as it is.
        If Mid(LibelleErreur, 1, 1) = sep0 Then
            ExtrLibelleErreur = Extr(LibelleErreur)
        Else
            ExtrLibelleErreur = LibelleErreur
        End If
    End Function

    ''' <summary>
    ''' Packs messages as sep0, text, sep0, old indentation, sep0, new indentation, sep0, so that
    ''' each further call nests the new text deeper than the previous one.
    ''' </summary>
    Public Function AjouteLibelleErreurPrecedent(ByVal LibelleErreur As String, ByVal ChaineAjoute As String) As String

        ' LibelleErreur s'utilise si une fonction dans la pile d'appel a ajouté une erreur au lieu d'être silencieuse
        ' ChaineAsjoute est le nouveau message

        ' la fonction compose une erreur qui contient les deux erreurs
        Dim AncienMessage, NouveauMessage As String

        Dim indiceMessageAncien, indiceMessageNouveau As Short
        If Mid(LibelleErreur, 1, 1) = sep0 Then
            ' il y avait déjà un message
            ' l'indentation du message précédent est mise dans IndiceMessageAncien
            ' l'indentation du message ChaineAjout sera IndiceMessageNouveau=IndiceMessageAncien+NbBlancPourRetrait

            ' le message correspond à LibéllèErreur
            NouveauMessage = LibelleErreur
            AncienMessage = Extr(NouveauMessage)                        ' le premier champ est la référence de l'indentation qui sera aujoutée pour le nouveau message
            indiceMessageAncien = ExtrNum(NouveauMessage)               ' c'est le champ 1 qui donne l'indentation de l'ancien message
            ' Worked example: a first call with the title "Titre" stores 3 and 3. A second call
            ' reads those values and indents its text by 6, storing 3 and 6, and a third call
            ' would then indent by 9.
            indiceMessageNouveau = ExtrNum(NouveauMessage) + indiceMessageAncien ' on calcule l'indentation de ChaineAjoute
            ' ChaineAjoute est donc LibelleErreur+ ChaineAjout
        Else
            ' on sépare LibelleErreur en deux parties : le titre et le message lui même
            ' LibelleErreur est le titre
            AncienMessage = LibelleErreur               ' c'est le titre qui est dans Libelle erreur
            ' A plain title starts the chain with a step of 3 spaces. With an empty title, the new
            ' text is not indented at all and 3 and 0 are stored, so the next call indents by 3.
            indiceMessageAncien = 3
            If AncienMessage <> "" Then
                indiceMessageNouveau = indiceMessageAncien
            Else
                indiceMessageNouveau = 0
            End If

        End If

        ' The new text is unpacked with ExtrLibelleErreur first, so a packed ChaineAjoute
        ' contributes only its text. That text must not contain sep0, because Extr stops at it
        ' when the result is read back.
        AjouteLibelleErreurPrecedent = sep0 & BaseUtil.Ajoute2CrLf(AncienMessage) & MiseEnFormeChaine(ExtrLibelleErreur(ChaineAjoute), indiceMessageNouveau) &
            sep0 & indiceMessageAncien & sep0 & indiceMessageNouveau & sep0

    End Function
    Public Function VerifSepDeci(ByRef s As String) As String
        Dim i As Int16
        VerifSepDeci = s
Redo:
        i = InStr(VerifSepDeci, AutreSepDeci)
        ' InStr finds an empty search string at position 1, so the empty test is what ends the
        ' loop when AutreSepDeci is unset.
        If i = 0 Or AutreSepDeci = "" Then Exit Function
        ' Replaces the one character at i and searches again from the start; for example, with
        ' AutreSepDeci "." and SepDeci ",", the string "1.5" becomes "1,5". AutreSepDeci is taken
        ' as a single character, and SepDeci must not contain it or the loop would not end.
        VerifSepDeci = Mid(VerifSepDeci, 1, i - 1) & SepDeci & Mid(VerifSepDeci, i + 1)
        GoTo Redo

    End Function
    ''' <summary>
    ''' lecture d'un texte entre caractère début et fin
    ''' </summary>
    ''' <param name="texte">chaine à traiter</param>
    ''' <param name="pos">position de départ, elle est renvoyée à la fin de la lecture = à la position de la fin (pour la lecture suivante)</param>
    ''' <param name="carDebut"></param>
    ''' <param name="carFin"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function lireEntreCaracteres(ByRef texte As String, ByRef pos As Integer, carDebut As String, carFin As String) As String
        Dim resultat = ""
        ' Uses 0-based indexes, unlike the Mid and InStr functions above; pos is the index of the
        ' opening character, and the search starts just after it.
        Dim i = texte.IndexOf(carFin, pos + 1)
        Dim j = texte.IndexOf(carDebut, pos + 1)
        ' A start character found before the next end character opens a nested pair. The recursive
        ' call moves j to that pair's end, and the search for the outer end resumes after it; only
        ' the outer span is returned, and the nested result is discarded.
        While j > 0 And j < i
            resultat = lireEntreCaracteres(texte, j, carDebut, carFin)
            If j < 0 Then
                i = -1
                Exit While
            End If
            i = texte.IndexOf(carFin, j + 1)
            Dim k = texte.IndexOf(carDebut, j + 1)
            If k > j Then
                j = k
            Else
                j = -1
            End If
        End While
        ' Worked example: for "(a(b)c)" with pos 0, the inner call reads "(b)" and sets j to 4,
        ' the outer end is then found at 6, and the result is the whole "(a(b)c)" with pos set to
        ' 6. Without a closing character, the rest of the text is returned and pos becomes -1.
        If i < 0 Then
            resultat = texte.Substring(pos)
        Else
            resultat = texte.Substring(pos, 1 + i - pos)
        End If
        pos = i
        Return resultat
    End Function

End Module
