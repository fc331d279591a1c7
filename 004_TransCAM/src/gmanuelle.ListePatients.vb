' Fills the patient list box on frmpatient from the patient table, filtered by the search text in
' critrech. chglispat builds a query string in the shared sqlstr variable, hands it to
' db_dyna_patient, then walks the dyna_patient recordset. Each row becomes one display line: birth
' date, padded last name, a tab, then first name. The row's identifiant is attached as item data.
' If the first query finds nothing, a second query is tried.
Option Compare Text
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Net.Mail
Imports System.Reflection
Imports System.Xml.XPath
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module gmanuelle

    Public Sub chglispat()
        Cursor.Current = Cursors.WaitCursor
        frmpatient.lispat.Items.Clear()
        If frmpatient.critrech.Text = "" Then
            sqlstr = "select * from patient order by nom, prenom"
        Else
            ' With no space in the text, the whole text is matched as a prefix of the patient or
            ' insured name, or exactly against secu; the trailing * is the Like prefix wildcard.
            If InStrRev(frmpatient.critrech.Text, " ") = 0 Then
                sqlstr = "select * from patient where nom like '" & trtaccentforlike(epuresql((frmpatient.critrech.Text))) & "*' or secu='" & epuresql((frmpatient.critrech.Text)) & "' or nomassu like '" & trtaccentforlike(epuresql(frmpatient.critrech.Text)) & "*' order by nom, prenom"
            Else
                ' The text is split at its last space, so "DUPONT JEAN" gives InStrRev 7, partnom
                ' "DUPONT" and partprenom of length 11-7=4, "JEAN".
                Dim partnom As String = trtaccentforlike(Left(epuresql(frmpatient.critrech.Text), InStrRev(frmpatient.critrech.Text, " ") - 1))
                Dim partprenom As String = trtaccentforlike(Right(epuresql(frmpatient.critrech.Text), Len(epuresql(frmpatient.critrech.Text)) - InStrRev(frmpatient.critrech.Text, " ")))
                ' The whole text is still tried as before, plus last-name/first-name prefix pairs
                ' for both the patient and the insured person.
                sqlstr = "select * from patient where nom like '" & trtaccentforlike(epuresql((frmpatient.critrech.Text))) & "*' or secu='" & epuresql((frmpatient.critrech.Text)) & "' or nomassu like '" & trtaccentforlike(epuresql(frmpatient.critrech.Text)) & "*' or (nom like '" & partnom & "*' and prenom like '" & partprenom & "*') or (nomassu like '" & partnom & "*' and prenomassu like '" & partprenom & "*') order by nom, prenom"
            End If
        End If
        db_dyna_patient(sqlstr)
        ' EOF and BOF both true means the recordset is empty, which sends control to the second
        ' query below.
        If Not (dyna_patient.EOF And dyna_patient.BOF) Then
            dyna_patient.MoveFirst()
            Do While Not dyna_patient.EOF
                Dim lnom As Integer
                Dim dtns As String
                Dim check As String
                ' Padding depends on name length so first names line up after the tab: length 0
                ' gets 35 spaces, 1–8 gets 20, 9–15 gets 5, longer gets none; "MARTIN" (6) gets
                ' 20.
                lnom = Len(dyna_patient.Fields("nom").Value)
                If lnom = 0 Then
                    check = Space(35)
                ElseIf lnom <= 8 Then
                    check = Space(20)
                ElseIf lnom <= 15 Then
                    check = Space(5)
                Else
                    check = ""
                End If
                ' When dnaiss is empty or not a date, an 8-character datelunaire is read as
                ' yyyymmdd and reordered, so "19850312" shows as "12/03/1985"; anything else shows
                ' "??/??/????".
                If Len(videsinull(dyna_patient.Fields("dnaiss"))) = 0 Or Not IsDate(videsinull(dyna_patient.Fields("dnaiss"))) Then
                    If Len(videsinull(dyna_patient.Fields("datelunaire"))) = 8 Then
                        dtns = Mid(dyna_patient.Fields("datelunaire").Value, 7, 2) & "/" & Mid(dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" & Left(dyna_patient.Fields("datelunaire").Value, 4)
                    Else
                        dtns = "??/??/????"
                    End If
                Else
                    dtns = VB6.Format(dyna_patient.Fields("dnaiss").Value, "dd/mm/yyyy")
                End If
                ' Loading stops once more than 32760 items are present. The cursor is reset before
                ' the message so the user is not left with a wait cursor.
                If frmpatient.lispat.Items.Count > 32760 Then
                    Cursor.Current = Cursors.Default
                    MsgBox("La liste a dépassé le maximum " & Chr(13) & Chr(10) & "Elle n'est que partiellement chargée")
                    Exit Do
                End If
                frmpatient.lispat.Items.Add(dtns & Space(4) & dyna_patient.Fields("nom").Value & check & Chr(9) & dyna_patient.Fields("prenom").Value)
                ' Str puts a leading space before non-negative numbers, so the stored item data is
                ' the id with that space.
                VB6.SetItemData(frmpatient.lispat, frmpatient.lispat.Items.Count - 1, Str(dyna_patient.Fields("identifiant").Value))
                dyna_patient.MoveNext()
            Loop
            Cursor.Current = Cursors.Default
        Else
            ' Reached only when the first query returned no rows. A leading digit switches to a
            ' secu prefix match instead of the exact secu match used above.
            If IsNumeric(Left(frmpatient.critrech.Text, 1)) Then
                sqlstr = "select * from patient where secu like'" & epuresql(frmpatient.critrech.Text) & "*' order by nom"
            Else
                ' Otherwise the whole text is tried as a name or insured-name prefix. Both
                ' fallback queries sort by nom only.
                sqlstr = "select * from patient where nom like'" & trtaccentforlike(epuresql(frmpatient.critrech.Text)) & "*' or nomassu like '" & trtaccentforlike(epuresql(frmpatient.critrech.Text)) & "*' order by nom"
            End If
            db_dyna_patient(sqlstr)
            If Not (dyna_patient.EOF And dyna_patient.BOF) Then
                dyna_patient.MoveFirst()
                Do While Not dyna_patient.EOF
                    Dim lnom As Integer
                    Dim cnom As String
                    Dim dtns As String
                    lnom = Len(dyna_patient.Fields("nom").Value)
                    If lnom = 0 Then
                        cnom = Space(35)
                    ElseIf lnom <= 8 Then
                        cnom = Space(20)
                    ElseIf lnom <= 15 Then
                        cnom = Space(5)
                    Else
                        cnom = ""
                    End If
                    If Len(videsinull(dyna_patient.Fields("dnaiss"))) = 0 Or Not IsDate(videsinull(dyna_patient.Fields("dnaiss"))) Then
                        If Len(videsinull(dyna_patient.Fields("datelunaire"))) = 8 Then
                            dtns = Mid(dyna_patient.Fields("datelunaire").Value, 7, 2) & "/" & Mid(dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" & Left(dyna_patient.Fields("datelunaire").Value, 4)
                        Else
                            dtns = "??/??/????"
                        End If
                    Else
                        dtns = VB6.Format(dyna_patient.Fields("dnaiss").Value, "dd/mm/yyyy")
                    End If
                    frmpatient.lispat.Items.Add(dtns & Space(4) & dyna_patient.Fields("nom").Value & cnom & Chr(9) & dyna_patient.Fields("prenom").Value)
                    VB6.SetItemData(frmpatient.lispat, frmpatient.lispat.Items.Count - 1, Str(dyna_patient.Fields("identifiant").Value))
                    dyna_patient.MoveNext()
                Loop
                Cursor.Current = Cursors.Default
            Else
                ' With no rows from either query the list stays empty and only the cursor is
                ' restored.
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

End Module
