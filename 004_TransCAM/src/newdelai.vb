' Lets the user create or change one delay entry for the current practitioner in an INI-style
' profile file. Leaving the order-number box runs LireDelai, which loads the entry stored under
' that number or switches the form to creation mode. The OK button validates the fields and writes
' "label;count;code" under key "delai" plus the order number, in section "Praticien" plus
' identtableprat. Option Compare Text makes the Select Case matches on the interval names
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class newdelai
    Inherits System.Windows.Forms.Form

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim chaine As String
        Dim ret As Integer
        Dim chaine2 As String



        ' IsNumeric is checked before any CDbl call, so text such as "abc" is rejected here and
        ' never reaches a conversion.
        If Not IsNumeric(noordre.Text) Then
            Dim tmpX As Short
            tmpX = MsgBox("Le numéro d'ordre doit être numérique.", MsgBoxStyle.Information, "TransCAM")
            Exit Sub
        ElseIf CDbl(noordre.Text) <= 0 Then
            Dim tmpX As Short
            tmpX = MsgBox("Le numéro d'ordre doit être supérieur à zéro.", MsgBoxStyle.Information, "TransCAM")
            Exit Sub
        ElseIf CDbl(noordre.Text) > 30 Then
            Dim tmpX As Short
            tmpX = MsgBox("Le numéro d'ordre doit être inférieur ou égal à 30.", MsgBoxStyle.Information, "TransCAM")
            Exit Sub
        ElseIf Len(libelle.Text) = 0 Then
            Dim tmpX As Short
            tmpX = MsgBox("Le libellé doit être renseigné .", MsgBoxStyle.Information, "TransCAM")
            Exit Sub
        End If


        If Not IsNumeric(nbre.Text) Then
            Dim tmpX As Short
            tmpX = MsgBox("Le nombre est invalide.", MsgBoxStyle.Information, "TransCAM")
            Exit Sub
        ElseIf CDbl(nbre.Text) < -1000 Or CDbl(nbre.Text) > 1000 Then
            Dim tmpX As Short
            tmpX = MsgBox("Le nombre doit être supérieur à -1000 et inférieur à 1000.", MsgBoxStyle.Information, "TransCAM")
            Exit Sub
        End If


        ' The label may contain ";": LireDelai takes the count and the code after the last two.
        chaine = libelle.Text & ";" & nbre.Text & ";"

        ' If the text matches no case, no code is appended and the value ends with ";". LireDelai
        ' then reads an empty code and shows "Jours".
        Select Case intervalle.Text
            Case "Jours"
                chaine = chaine & "d"
            Case "Semaines"
                chaine = chaine & "ww"
            Case "Mois"
                chaine = chaine & "m"
            Case "Années"
                chaine = chaine & "yyyy"
        End Select

        ' The key is built from the text exactly as typed, so "05" and "5" name different entries.
        ret = WritePrivateProfileString("Praticien" & identtableprat, "delai" & noordre.Text, chaine, tcecini)

        Me.Close()
    End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    Private Sub Command3_Click()
        Me.Close()
    End Sub


    Sub LireDelai()
        Dim chaine As String
        Dim ret As Integer
        Dim chaine2 As String
        Dim i As Short

        ' The API fills a 255-character buffer and returns how many characters it copied. Left
        ' keeps only those, which drops the space padding. A missing key returns the empty
        ' default.
        chaine2 = Space(255)
        ret = GetPrivateProfileString("Praticien" & identtableprat, "delai" & noordre.Text, "", chaine2, 255, tcecini)
        chaine = Strings.Left(chaine2, ret)

        If Len(chaine) > 0 Then
            ' The label may contain ";": it ends at the last ";" but one.
            i = InStrRev(chaine, ";")
            ' Example: "Rappel;a;3;m" has its last ";" at position 10 and the one before it at 8.
            ' This gives the label "Rappel;a" and the remainder "3;m". A value with a single ";"
            ' makes i zero and falls through to creation mode.
            If i > 1 Then i = InStrRev(chaine, ";", i - 1)
            If i > 0 Then
                chaine2 = Strings.Left(chaine, i - 1)
                chaine = Mid(chaine, i + 1)
                i = InStr(chaine, ";")
                If i > 0 Then
                    libelle.Text = chaine2
                    ' Val reads only the leading number, so "3x" shows 3 and text that starts with
                    ' no digits shows 0.
                    nbre.Text = CStr(Val(Strings.Left(chaine, i - 1)))
                    Select Case Mid(chaine, i + 1)
                        Case "d"
                            intervalle.Text = "Jours"
                        Case "ww"
                            intervalle.Text = "Semaines"
                        Case "m"
                            intervalle.Text = "Mois"
                        Case "yyyy"
                            intervalle.Text = "Années"
                        Case Else
                            intervalle.Text = "Jours"
                    End Select
                    Me.Text = "Modification d'un bouton"
                    Exit Sub
                End If
            End If
        End If

        ' Reached for a missing or malformed entry. The label and count boxes keep whatever they
        ' already held.
        Me.Text = "Création d'un nouveau bouton"
        If intervalle.SelectedIndex = -1 Then intervalle.SelectedIndex = 0

    End Sub

    Private Sub noordre_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles noordre.Leave
        LireDelai()
    End Sub


End Class
