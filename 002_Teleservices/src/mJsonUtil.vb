Option Compare Text

Public Module mJsonUtil

    ''' <summary>
    ''' Strips every [, ] and { and splits on }, so each chunk is one flat object body and any
    ''' nesting is lost. Substring(1) drops each chunk's first character, which is the separating
    ''' comma on later chunks and the first key's opening quote on the first chunk. Blank chunks,
    ''' such as the one after the final }, are skipped.
    ''' </summary>
    Public Function decodeJSONListe(jsonString As String) As List(Of Dictionary(Of String, String))
        Dim retour As New List(Of Dictionary(Of String, String))

        jsonString = jsonString.Replace("[", "")
        jsonString = jsonString.Replace("]", "")
        jsonString = jsonString.Replace("{", "")
        Dim elem() As String = jsonString.Split("}")
        For i As Integer = 0 To elem.Length - 1
            If elem(i).Trim().Length > 0 Then
                Dim dic As Dictionary(Of String, String) = decodeJSON(elem(i).Substring(1))
                retour.Add(dic)
            End If
        Next

        Return retour
    End Function

    ''' <summary>
    ''' Splits on commas, then splits each piece on double quotes, so the pieces alternate between
    ''' outside and inside quotes. A ":" piece, bare or leading, switches from building the key to
    ''' building the value.
    ''' </summary>
    Public Function decodeJSON(jsonString As String) As Dictionary(Of String, String)
        Dim retour As New Dictionary(Of String, String)

        jsonString = jsonString.Replace("{", "")
        jsonString = jsonString.Replace("}", "")

        Dim elem() As String = jsonString.Split(",")

        Dim variable As String = ""
        Dim valeur As String = ""
        ' Set when the colon is among the last two quote-pieces, meaning a comma inside the value
        ' split it; the next comma piece is then appended after a restored ",". For example,
        ' "k":"a,b" splits into "k":"a and b" and yields k = a,b.
        Dim suite As Boolean = False
        Dim valeurCommenceParDeuxPoints As Boolean = False
        For i As Integer = 0 To elem.Length - 1
            Dim elem2 As String() = elem(i).Split("""")
            Dim debutDansChaine As Boolean = suite
            If suite Then
                valeur &= ","
                If elem2.Count > 1 Then
                    suite = False
                End If
            Else
                variable = ""
                valeur = ""
                valeurCommenceParDeuxPoints = False
                suite = False
            End If

            For j As Integer = 0 To elem2.Count - 1
                Dim morceau As String = elem2(j)
                If (j Mod 2 = 0) <> debutDansChaine Then morceau = morceau.Trim()
                If morceau.Length > 0 Then
                    If valeurCommenceParDeuxPoints Then
                        valeur &= morceau
                    ElseIf morceau = ":" Then
                        valeurCommenceParDeuxPoints = True
                        If j + 2 >= elem2.Length Then
                            suite = True
                        End If
                    ElseIf morceau(0) = ":" Then
                        valeurCommenceParDeuxPoints = True
                        valeur &= morceau.Substring(1).Trim()
                    Else
                        variable &= morceau
                    End If
                End If
            Next
            If suite = False AndAlso (variable.Length > 0 OrElse valeurCommenceParDeuxPoints) Then
                ' Dictionary.Add throws on a key already present, so duplicate keys in the input
                ' raise an exception.
                retour.Add(variable, valeur)
            End If
        Next

        Return retour
    End Function

    ''' <summary>
    ''' Values that start with { and end with } are inserted raw as nested objects; all other values
    ''' are escaped and quoted. An empty dictionary gives "{  }".
    ''' </summary>
    Public Function encodeJSONListe(dic As Dictionary(Of String, String)) As String
        Dim retour As String = "{ "

        Dim onContinue As Boolean = True

        For Each kvp As KeyValuePair(Of String, String) In dic
            If onContinue = False Then
                retour &= ","
            End If
            retour &= """" & echapperJSON(kvp.Key) & """:"
            If Left(kvp.Value, 1) = "{" AndAlso Right(kvp.Value, 1) = "}" Then
                retour &= kvp.Value
            Else
                retour &= """" & echapperJSON(kvp.Value) & """"
            End If
            onContinue = False
        Next
        retour &= " }"
        Return retour
    End Function

    Private Function echapperJSON(texte As String) As String
        If texte Is Nothing Then Return ""
        ' Backslashes are doubled before quotes are escaped, so the backslashes added for quotes
        ' are not doubled again.
        Return texte.Replace("\", "\\").Replace("""", "\""")
    End Function



End Module
