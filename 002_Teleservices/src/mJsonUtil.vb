Option Compare Text

Public Module mJsonUtil

    Public Function decodeJSONListe(jsonString As String) As List(Of Dictionary(Of String, String))
        Dim retour As New List(Of Dictionary(Of String, String))

        jsonString = jsonString.Replace("[", "")
        jsonString = jsonString.Replace("]", "")
        jsonString = jsonString.Replace("{", "")
        Dim elem() As String = jsonString.Split("}")
        For i As Integer = 0 To elem.Length - 1
            If elem(i).Length > 0 Then
                Dim dic As Dictionary(Of String, String) = decodeJSON(elem(i).Substring(1))
                retour.Add(dic)
            End If
        Next

        Return retour
    End Function

    Public Function decodeJSON(jsonString As String) As Dictionary(Of String, String)
        Dim retour As New Dictionary(Of String, String)

        jsonString = jsonString.Replace("{", "")
        jsonString = jsonString.Replace("}", "")

        Dim elem() As String = jsonString.Split(",")

        Dim variable As String = ""
        Dim valeur As String = ""
        Dim suite As Boolean = False
        Dim valeurCommenceParDeuxPoints As Boolean = False
        For i As Integer = 0 To elem.Length - 1
            Dim elem2 As String() = elem(i).Split("""")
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
                If elem2(j).Length > 0 Then
                    If valeurCommenceParDeuxPoints Then
                        valeur &= elem2(j)
                    ElseIf elem2(j) = ":" Then
                        valeurCommenceParDeuxPoints = True
                        If j + 2 >= elem2.Length Then
                            suite = True
                        End If
                    ElseIf elem2(j)(0) = ":" Then
                        valeurCommenceParDeuxPoints = True
                        valeur &= elem2(j).Substring(1)
                    Else
                        variable &= elem2(j)
                    End If
                End If
            Next
            If suite = False Then
                retour.Add(variable, valeur)
            End If
        Next

        Return retour
    End Function

    Public Function encodeJSONListe(dic As Dictionary(Of String, String)) As String
        Dim retour As String = "{ "

        Dim onContinue As Boolean = True

        For Each kvp As KeyValuePair(Of String, String) In dic
            If onContinue = False Then
                retour &= ","
            End If
            retour &= """" & kvp.Key & """:"
            If Left(kvp.Value, 1) <> "{" Then retour &= """"
            retour &= kvp.Value
            If Right(kvp.Value, 1) <> "}" Then retour &= """"
            onContinue = False
        Next
        retour &= " }"
        Return retour
    End Function



End Module
