''' <summary>
''' The regular replacement assistant that definirUnRemplacementRegulier opens: the days on which
''' the replacement holds, and optionally the period, kept in rcritremp in the form that
''' remplacementautoriseunjour reads (7 characters O/N, Monday first and Sunday last, then the start
''' and end as yyyymmdd for a period).
''' </summary>
Friend Class definitionremplacementregulier
    Public rcritremp As String = ""

    Private ReadOnly Property jours As CheckBox()
        Get
            Return New CheckBox() {lundi, mardi, mercredi, jeudi, vendredi, samedi, dimanche}
        End Get
    End Property

    ''' <summary>Shows rcritremp: an empty or short criterion allows every day.</summary>
    Public Sub affiche()
        Dim i As Integer
        For i = 0 To 6
            jours(i).Checked = Len(rcritremp) < 7 OrElse Mid(rcritremp, i + 1, 1) = "O"
        Next
        periode.Checked = Len(rcritremp) = 23
        If periode.Checked Then
            debut.Value = DateSerial(Val(Mid(rcritremp, 8, 4)), Val(Mid(rcritremp, 12, 2)), Val(Mid(rcritremp, 14, 2)))
            fin.Value = DateSerial(Val(Mid(rcritremp, 16, 4)), Val(Mid(rcritremp, 20, 2)), Val(Mid(rcritremp, 22, 2)))
        End If
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim i As Integer
        If periode.Checked And fin.Value < debut.Value Then
            MsgBox("La fin de la période précède son début")
            Exit Sub
        End If
        rcritremp = ""
        For i = 0 To 6
            rcritremp = rcritremp & IIf(jours(i).Checked, "O", "N")
        Next
        If periode.Checked Then rcritremp = rcritremp & Format(debut.Value, "yyyyMMdd") & Format(fin.Value, "yyyyMMdd")
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub periode_CheckedChanged(sender As Object, e As EventArgs) Handles periode.CheckedChanged
        debut.Enabled = periode.Checked
        fin.Enabled = periode.Checked
    End Sub
End Class
