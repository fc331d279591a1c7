Option Compare Text

Imports DMPLibrary.Tools.CDAReader
Public Module TalmeraLectureHprim
    Public Const s_tild As String = "~"
    Public Const caraDeConversion As String = "|"

    Public Const i_nb_car_entete As Short = 40
    Public nbOccurences As Short
    Public declare Function CopyFile Lib "kernel32" Alias "CopyFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Int32) As Int32
    Public declare Function DeleteFile Lib "kernel32" Alias "DeleteFileA" (Byval lpFileName As String) As Int32
    Public declare Function MoveFile Lib "kernel32" Alias "MoveFileA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String) As Int32
    Public occurences() As Short
    Public nbChamps As Double
    Public resultats() As var_biologie


    Private Sub Traite_Erreur(ByRef s_ProcName As String)
        MsgBox("Erreur n°" & CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.OKOnly, s_ProcName)
    End Sub

    Public Function changePipe(ByRef chaine As String)
        Dim pipe As String = "|"
        changePipe = ""
        Dim i As Double = 1
        While i <= Len(chaine)
            If (Mid(chaine, i, 1) = pipe) Then
                changePipe = changePipe & "|"
            Else
                changePipe = changePipe & Mid(chaine, i, 1)
            End If
            i = i + 1
        End While
    End Function

    Private Sub Remplace_Entete(ByRef s_firstline As String, ByRef s_filename As String)
        Dim s_ligne As String = ""

        On Error GoTo CatchError
        'Lecture des données du fichier
        FileOpen(1, s_filename, OpenMode.Binary, openaccess.Read)
        'Ouverture du fichier temporaire
        FileOpen(2, s_filename & ".new", OpenMode.Binary, OpenAccess.Write)
        'Ecriture de la nouvelle ligne d'en tête
        FilePut(2, s_firstline)
        ' Reads past the old header so that it is not copied after the new one. Empty lines are
        ' dropped and every kept line gets a leading space.
        INPUT(1, s_ligne)
        While Not (EOF(1))
            s_ligne = LineInput(1)
            If s_ligne <> "" Then
                FilePut(2, " " & s_ligne)
            End If
        End While
        FileClose(1)
        DeleteFile(s_filename)
        ' File 2 is closed before MoveFile because the temporary file must no longer be open when
        ' it is renamed.
        FileClose(2)
        MoveFile(s_filename & ".new", s_filename)
        Exit Sub
CatchError:
        FileClose(1)
        FileClose(2)
        Dim s_Proc As String = "Remplace_Entete"
        Traite_Erreur(s_Proc)
    End Sub
    Private Function File_Crypte(ByRef s_Way As String, ByRef s_file_name As String) As Boolean
        Dim s_ligne As String = ""
        On Error GoTo CatchError

        ' Stays True unless a line after the first contains FIN, FICHIER or LAB, in any case. A
        ' read error also leaves it True.
        File_Crypte = True
        'ouverture du fichier des entetes
        FileOpen(1, s_Way & "\" & s_file_name, OpenMode.Input)
        ' The first record is read and ignored, so its content never affects the result.
        INPUT(1, s_ligne)
        ' Récupération de l'information sûr le type de resultat : fichier Crypté
        ' Lecture de toutes les autres lignes de résultat
        While Not (EOF(1))
            INPUT(1, s_ligne)
            If InStr(1, s_ligne, "FIN", CompareMethod.Text) > 0 Or InStr(1, s_ligne, "FICHIER", CompareMethod.Text) > 0 Or InStr(1, s_ligne, "LAB", CompareMethod.Text) > 0 Then
                File_Crypte = False
                Exit While
            End If
        End While
        FileClose(1)
ExitHere:
        Exit Function
CatchError:
        FileClose(1)
        Exit Function
    End Function
    Private Function Verif_Entete(ByRef s_Way As String, ByRef s_file_name As String) As Boolean
        ' Cette fonction sert à vérifier que les données dans le fichier qu'on vient de lire
        ' sont bien en accord avec la structure attendue. 
        ' Dans le cas contraire, il y a double entêtes dans le fichier et on remplace donc 
        '          la ligne d'entête par un espace

        ' Le fonctionnement repose sur la recherche du ~FF qui est normalement supprimé 
        '          dans la fonction changepipe

        ' Retourne True si le format est respecté
        Dim s_ligne As String = ""
        Const i_len_line As Short = 256
        Dim colonne As Integer
        On Error GoTo CatchError

        Verif_Entete = True
        'ouverture du fichier des entetes
        FileOpen(1, s_Way & "\" & s_file_name, OpenMode.Binary, openaccess.Read)
        INPUT(1, s_ligne)

        FileClose(1)
        ' A tilde in the first 40 characters means the header still holds escape codes, so it is
        ' expanded and written back before it is checked.
        If InStr(1, Mid(s_ligne, 1, i_nb_car_entete), s_tild, CompareMethod.Text) > 0 Then
            s_ligne = Verif_Chaine(s_ligne)
            Remplace_Entete(s_ligne, s_Way & "\" & s_file_name)
        End If
        FileOpen(1, s_Way & "\" & s_file_name, OpenMode.Input)

        s_ligne = LineInput(1)
        ' Columns 1 to 124 only have to hold characters whose code is at most 255. Columns 123 and
        ' 124 are the ones isHPRIM1 reads.
        For colonne = 1 To i_nb_car_entete
            If Asc(Mid(s_ligne, colonne, 1)) > 255 Then
                GoTo INVALID
            End If
        Next colonne
        For colonne = 41 To 80
            If Asc(Mid(s_ligne, colonne, 1)) > 255 Then
                GoTo INVALID
            End If
        Next colonne
        For colonne = 81 To 120
            If Asc(Mid(s_ligne, colonne, 1)) > 255 Then
                GoTo INVALID
            End If
        Next colonne
        For colonne = 121 To 122
            If Asc(Mid(s_ligne, colonne, 1)) > 255 Then
                GoTo INVALID
            End If
        Next colonne
        For colonne = 123 To 124
            If Asc(Mid(s_ligne, colonne, 1)) > 255 Then
                GoTo INVALID
            End If
        Next colonne
        ' Columns 125 to 256 must all be spaces. A header shorter than 256 characters makes Asc
        ' fail on an empty string, which lands in CatchError and returns False.
        For colonne = 125 To i_len_line
            If Asc(Mid(s_ligne, colonne, 1)) <> 32 Then
                GoTo INVALID
            End If
        Next colonne
        FileClose(1)
ExitHere:
        Exit Function

INVALID:
        Verif_Entete = False
        FileClose(1)
        Exit Function
CatchError:
        Verif_Entete = False
        FileClose(1)
        Exit Function
    End Function

    Private Function Verif_Chaine(ByRef s_str As String) As String
        Dim s_str_mod As String
        Dim i_posi_tild As Short
        Dim i_posi_dep_conv As Short
        Dim s_mod As String

        On Error GoTo CatchError

        If InStr(1, s_str, s_tild, CompareMethod.Text) > 0 Then
            i_posi_dep_conv = 1
            i_posi_tild = 0
            s_str_mod = ""
            ' première recherche d'un tilde
            i_posi_tild = InStr(CInt(i_posi_dep_conv), s_str, s_tild, CompareMethod.Text)
            ' Tant qu'on trouve un tilde à modifier

            While i_posi_tild <> 0 And Len(s_str_mod) < 256
                ' Each escape takes three characters: the tilde, a code and one more. The text
                ' before it is passed on as i_len_name so that padding can line the field up on 40
                ' columns.
                s_str_mod = s_str_mod & Mid(s_str, CInt(i_posi_dep_conv), CInt(i_posi_tild - i_posi_dep_conv)) _
                    & Convers_tild(Mid(s_str, CInt(i_posi_tild), 2), CShort(Len(Mid(s_str, CInt(i_posi_dep_conv), CShort(i_posi_tild - i_posi_dep_conv)))))
                i_posi_tild = CInt(i_posi_tild + 3)
                i_posi_dep_conv = CInt(i_posi_tild)
                If i_posi_dep_conv >= Len(s_str) Then Exit While
                ' nouvelle recherche d'un tilde
                i_posi_tild = InStr(CInt(i_posi_dep_conv), s_str, s_tild, CompareMethod.Text)
            End While
            Verif_Chaine = s_str_mod & Mid(s_str, CInt(i_posi_dep_conv))
        Else
            Verif_Chaine = s_str
        End If
        Exit Function
CatchError:
        Dim s_Proc As String = "Verif_Chaine"
        Traite_Erreur(s_Proc)
        Exit Function
    End Function

    Private Function Convers_tild(ByRef s_str As String, ByRef i_len_name As Short) As String
        Dim i_nb_blanc As Short = 0
        Dim s_blanc As String = ""
        Dim i As Short

        On Error GoTo CatchError
        ' Option Compare Text applies here, so "~f" matches "~F". Any other code pads the
        ' preceding text to 40 characters: "DUPONT" (6) gets 34 spaces.
        Select Case s_str
            Case "~~"
                i_nb_blanc = 2
            Case "~F"
                i_nb_blanc = 130
            Case Else
                i_nb_blanc = 40 - i_len_name
        End Select
        ' At exactly 40 characters the count is 0, so the two escape characters are returned
        ' unchanged. Above 40 the count is negative, the loop does not run and the escape becomes
        ' an empty string.
        If i_nb_blanc Then
            For i = 1 To i_nb_blanc
                s_blanc = s_blanc & " "
            Next i
        Else
            s_blanc = s_str
        End If
        Convers_tild = s_blanc
        Exit Function
CatchError:
        Dim s_Proc As String = "Convers_tild"
        Traite_Erreur(s_Proc)
        Exit Function
    End Function

    Public Function enleve_10_et_13(chaine As String) As String
        'Fonction qui enlève les "retour chariot" dans les noms CR GO d'hprim
        'car ils gènent l'affichage lorsqu'on fait des retours chariots sur Talmera .
        'Si saut de ligne voulu mettre le caractère espace à la place.
        ' Ex : Il faut dans ce cas là : mettre KIT CTL/CONN/GAZ

        On Error GoTo CatchError

        enleve_10_et_13 = ""
        For i As Integer = 1 To Len(chaine)
            ' LF becomes a space and CR is dropped, so a CRLF pair turns into a single space.
            If (Asc(Mid(chaine, i, 1)) <> 10) And (Asc(Mid(chaine, i, 1)) <> 13) Then  'si n'est pas un retour chariot ou un saut de ligne alors on met dans la chaine de retour
                enleve_10_et_13 &= Mid(chaine, i, 1)
            ElseIf (Asc(Mid(chaine, i, 1)) = 10) Then 'si saisut de ligne alors met un espce
                enleve_10_et_13 &= " "
            End If
        Next
Exit Function
CatchError:
        ' Any character error skips that character and keeps going instead of stopping.
        Resume Next
    End Function

    Public Function isHPRIM1(ByRef contenuFichier As String) As Boolean
        Try
            ' Any failure while reading the first line gives False instead of an error.
            isHPRIM1 = Mid(OutilsCommunication.lireLigne(contenuFichier), 123, 2) = "01"
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function getLibelleHprimNormalise(ByVal libelleComplet As String) As String
        'Hprim retourne le libellé de la variable et son code avant, il faut faire en sorte d'avoir
        'le libellé seulement
        Dim finLibelle As Integer = libelleComplet.Length - 1

        'Etant donné que la représentation du libellé est [Libellé][.|' ']*[Code]
        'On enlève tout type de séparateurs pouvant être utilisés avant le code
        For i As Integer = libelleComplet.Length - 1 To 0 Step -1
            Select Case libelleComplet.Chars(i)
                Case ".", " ", ":"
                Case Else
                    finLibelle = i 'Mise en place de la borne de fin du libellé
                    Exit For 'On ne cherche pas plus loin si on a trouvé la fin du libellé
            End Select
        Next

        'Enlever "é" et "è" parce que parfois c'est écris avec un "e"
        'Et donc on a pas toujours le même résultat, alors qu'ils disent la même chose 
        libelleComplet = libelleComplet.Replace("é", "e")
        libelleComplet = libelleComplet.Replace("è", "e")

        getLibelleHprimNormalise = UCase(Trim(libelleComplet.Substring(0, finLibelle + 1)))
    End Function

    ''' <summary>
    ''' Skips premiereLigne - 1 lines, so 3 starts reading at the third line and 1 skips nothing.
    ''' Only lines starting with RES become results, and reading stops at a line starting with
    ''' ****FIN**** or once contenuFichier is empty.
    ''' </summary>
    Public Sub LectureFichier(contenuFichier As String, ByRef premiereLigne As Double)
        'Read the results of contenuFichier starting at premiereLigne (generaly 3)


        Dim posLigne As Double = 1
        Dim pos As Integer
        Dim ligne As String
        While posLigne <> premiereLigne
            ligne = OutilsCommunication.lireLigneD(contenuFichier)
            posLigne = posLigne + 1
        End While

        nbChamps = 0
        ' Slot 0 is never filled; results start at index 1 and nbChamps is their count. Every call
        ' discards the results of the previous one.
        ReDim resultats(0)

        Do
            pos = 0
            nbOccurences = 0
            ligne = OutilsCommunication.lireLigneD(contenuFichier)

            If Left(ligne, 3) = "RES" Then
                While InStr(pos + 1, ligne, "|") <> 0
                    nbOccurences = nbOccurences + 1         'Nombre d'occurences du séparateur
                    ReDim Preserve occurences(nbOccurences)
                    occurences(nbOccurences) = InStr(pos + 1, ligne, "|") 'Tableau contenant les emplaccements des séparateurs
                    pos = InStr(pos + 1, ligne, "|")
                End While

                ' Incrementation du nombre de variables
                nbChamps = nbChamps + 1
                ' Redimensionement du nombre de var_biologi pour avoir le bon nombre de variables
                ReDim Preserve resultats(nbChamps)
                ' Redim de la variable uniteVariable d'un var_biologi => 2 pour double unités
                resultats(nbChamps) = New var_biologie
                ' Both unit slots always exist, so unit 0 and unit 1 can be read even when the
                ' line stops early. Fields not on the line stay at their defaults.
                resultats(nbChamps).uniteVariable = New List(Of uneUniteVariable)
                resultats(nbChamps).uniteVariable.Add(New uneUniteVariable)
                resultats(nbChamps).uniteVariable.Add(New uneUniteVariable)

                ' Field n lies between separators n and n+1. When separator n is the last one, the
                ' field runs to the end of the line. For "RES|GLUCOSE|GLU|N|5.2", the label is
                ' GLUCOSE, typeResult is N and value is 5.2. The code after the second separator
                ' is never stored.
                If nbOccurences > 1 Then
                    resultats(nbChamps).libelleVariable = Mid(ligne, occurences(1) + 1, (occurences(2) - occurences(1)) - 1)
                End If
                If nbOccurences = 1 Then
                    resultats(nbChamps).libelleVariable = Mid(ligne, occurences(1) + 1)
                End If
                resultats(nbChamps).libelleVariable = getLibelleHprimNormalise(resultats(nbChamps).libelleVariable)

                'Il ne faut pas utiliser le code pour les résultats, car tous les hop n'utilisent pas les mêmes codes
                'A cause de ça, les variables se retrouent avec doubles résultats 

                resultats(nbChamps).codeVariable = ""

                If nbOccurences > 3 Then
                    resultats(nbChamps).typeResult = Mid(ligne, occurences(3) + 1, (occurences(4) - occurences(3)) - 1)
                End If

                If nbOccurences = 3 Then
                    resultats(nbChamps).typeResult = Mid(ligne, occurences(3) + 1)
                End If

                If nbOccurences > 4 Then
                    resultats(nbChamps).uniteVariable(0).valeurVariable = Mid(ligne, occurences(4) + 1, (occurences(5) - occurences(4)) - 1)
                End If

                If nbOccurences = 4 Then
                    resultats(nbChamps).uniteVariable(0).valeurVariable = Mid(ligne, occurences(4) + 1)
                End If

                If nbOccurences > 5 Then
                    resultats(nbChamps).uniteVariable(0).uniteVariable = Mid(ligne, occurences(5) + 1, (occurences(6) - occurences(5)) - 1)
                End If

                If nbOccurences = 5 Then
                    resultats(nbChamps).uniteVariable(0).uniteVariable = Mid(ligne, occurences(5) + 1)
                End If

                If nbOccurences > 6 Then
                    resultats(nbChamps).uniteVariable(0).lowRef = Mid(ligne, occurences(6) + 1, (occurences(7) - occurences(6)) - 1)
                End If

                If nbOccurences = 6 Then
                    resultats(nbChamps).uniteVariable(0).lowRef = Mid(ligne, occurences(6) + 1)
                End If

                If nbOccurences > 7 Then
                    resultats(nbChamps).uniteVariable(0).highRef = Mid(ligne, occurences(7) + 1, (occurences(8) - occurences(7)) - 1)
                End If

                If nbOccurences = 7 Then
                    resultats(nbChamps).uniteVariable(0).highRef = Mid(ligne, occurences(7) + 1)
                End If

                If nbOccurences > 8 Then
                    resultats(nbChamps).indicAnormalite = Mid(ligne, occurences(8) + 1, (occurences(9) - occurences(8)) - 1)
                End If

                If nbOccurences = 8 Then
                    resultats(nbChamps).indicAnormalite = Mid(ligne, occurences(8) + 1)
                End If

                If nbOccurences > 9 Then
                    resultats(nbChamps).statutResult = Mid(ligne, occurences(9) + 1, (occurences(10) - occurences(9)) - 1)
                End If

                If nbOccurences = 9 Then
                    resultats(nbChamps).statutResult = Mid(ligne, occurences(9) + 1)
                End If

                If nbOccurences > 10 Then
                    resultats(nbChamps).uniteVariable(1).valeurVariable = Mid(ligne, occurences(10) + 1, (occurences(11) - occurences(10)) - 1)
                End If

                If nbOccurences = 10 Then
                    resultats(nbChamps).uniteVariable(1).valeurVariable = Mid(ligne, occurences(10) + 1)
                End If

                If nbOccurences > 11 Then
                    resultats(nbChamps).uniteVariable(1).uniteVariable = Mid(ligne, occurences(11) + 1, (occurences(12) - occurences(11)) - 1)
                End If

                If nbOccurences = 11 Then
                    resultats(nbChamps).uniteVariable(1).uniteVariable = Mid(ligne, occurences(11) + 1)
                End If

                If nbOccurences > 12 Then
                    resultats(nbChamps).uniteVariable(1).lowRef = Mid(ligne, occurences(12) + 1, (occurences(13) - occurences(12)) - 1)
                End If

                If nbOccurences = 12 Then
                    resultats(nbChamps).uniteVariable(1).lowRef = Mid(ligne, occurences(12) + 1)
                End If

                If nbOccurences >= 13 Then
                    resultats(nbChamps).uniteVariable(1).highRef = Mid(ligne, occurences(13) + 1)
                End If
            End If
        Loop Until Left(ligne, 11) = "****FIN****" Or (contenuFichier.Length = 0)
    End Sub

End Module
