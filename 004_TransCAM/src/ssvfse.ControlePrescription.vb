' Checks services against stored rules: whether a service needs a prescription, read from the
' prestadiv table, and whether a coefficient fits the bounds in the shared prescont record, which
' must already describe that same service. A helper wraps MsgBox for warnings. Option Compare Text
' makes string comparisons ignore case, so a flag of "o" also matches "O".
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module ssvfse
	
    Function necessiteprescription(ByRef prestap As String) As Short
        Dim erreur As Object
        ' Single quotes are doubled so the trimmed code can sit inside the SQL literal.
        sqlstr = "select * from prestadiv where codeprestation='" & Replace(Trim(prestap), "'", "''") & "'"
        snapcont = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' When no row is found, the service needs no prescription and the SF question is never
        ' asked.
        If snapcont.EOF And snapcont.BOF Then
            necessiteprescription = False
            snapcont.Close()
            snapcont = Nothing
        Else
            snapcont.MoveFirst()
            If videsinull(snapcont.Fields("prescription")) = "O" Then
                necessiteprescription = True
            Else
                necessiteprescription = False
            End If
            snapcont.Close()
            snapcont = Nothing
            ' For SF, the module-level validpasprescrippoursf overrides the table value: 0 asks
            ' the user once and stores 1 for yes or 2 for no, so later calls reuse that answer
            ' without asking again.
            If prestap = "SF" Then
                Select Case validpasprescrippoursf
                    Case 0
                        erreur = MsgBox("Le traitement SF est-il l'observation et le traitement à domicile d'une grossesse demandant une surveillance intensive (soumise à prescription médicale)", CInt(MsgBoxStyle.YesNo))
                        If erreur = 6 Then 'prescription justifiée pour une grossesse
                            validpasprescrippoursf = 1
                            necessiteprescription = True
                        Else
                            validpasprescrippoursf = 2
                            necessiteprescription = False
                        End If
                    Case 1 'prescription justifiée
                        necessiteprescription = True
                    Case 2 'prescription non justifiée
                        necessiteprescription = False
                End Select
            End If
        End If
    End Function
    Function controlecoefficient(ByRef prestap As String, ByRef coef As Single) As Boolean
        If prescont.presta_Renamed = prestap Then
            ' A bound of zero or less means no bound; e.g. coefmin 2, coefmax 0 and coef 1.5 give
            ' False.
            If prescont.coefmin > 0 Then
                If prescont.coefmin > coef Then controlecoefficient = False : Exit Function
            End If
            If prescont.coefmax > 0 Then
                If prescont.coefmax < coef Then controlecoefficient = False : Exit Function
            End If
            If coef >= 10000 Then
                controlecoefficient = False
            Else
                controlecoefficient = True
            End If
        ElseIf prescont.presta_Renamed = "" Then
            controlecoefficient = False
        Else
            ' After this message the function returns its default, False.
            MsgBox("Voir PL controlecoefficient avec presta invalide", CInt(MsgBoxStyle.OkOnly))
        End If
    End Function
    Public Function msgboxe(ByRef Texte As Object, ByRef param As Object) As Integer
        If param = MsgBoxStyle.OkOnly Then
            msgboxe = MsgBox(Texte & vbLf & vbCr, MsgBoxStyle.Exclamation)
        Else
            ' The caller's style is added to Critical, e.g. OkCancel (1) plus Critical (16) gives
            ' 17.
            msgboxe = MsgBox(Texte & vbLf & vbCr & "OK pour voir les anomalies suivantes" & vbLf & vbCr & "Annuler pour abandonner", CInt(param + MsgBoxStyle.Critical))
        End If
    End Function

End Module
