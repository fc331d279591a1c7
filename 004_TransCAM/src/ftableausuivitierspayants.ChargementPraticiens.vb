Option Compare Text

Partial Class ftableausuivitierspayants
    Inherits System.Windows.Forms.Form


    Private Sub LoadPraticien()
        'Empty the combobox
        comboPrat.Items.Clear()

        'Add the eveything non selection constant
        comboPrat.Items.Add("(Tous)")
        ' "(Tous)" stays selected when no practitioner matches.
        comboPrat.SelectedIndex = 0

        Dim rIndex As Short
        rIndex = 0
        Dim strPrat As String
        strPrat = "SELECT nomps, prenomps, idps, noidentfac " & " From praticien ORDER BY nomps, prenomps;"

        'open the recordset containing the guys names
        rsPraticien = bdd.OpenRecordset(strPrat)
        Do While Not rsPraticien.EOF
            comboPrat.Items.Add(rsPraticien.Fields("nomps").Value & " " & rsPraticien.Fields("prenomps").Value & " (" & rsPraticien.Fields("noidentfac").Value & ")")

            ' Incremented before the match test because "(Tous)" holds index 0, so each
            ' practitioner sits at its record position plus one.
            rIndex = rIndex + 1
            ' A default of zero means none was given, so the current practitioner is matched
            ' instead.
            If lDefaultPrat <> 0 Then
                If rsPraticien.Fields("idps").Value = lDefaultPrat Then 'Select the guy involved in the facture
                    comboPrat.SelectedIndex = rIndex
                End If

            Else
                If rsPraticien.Fields("idps").Value = identtableprat Then 'Select the guy involved in the facture
                    comboPrat.SelectedIndex = rIndex
                End If
            End If
            rsPraticien.MoveNext()
        Loop
        bSelectChange = False
    End Sub


End Class
