' Form that lets the user pick one replacement row from the shared recordset rs. On load, it walks
' rs from the first row and lists each row whose replacement dates pass
' remplacementautoriseunjour, adding the practitioner's name and first name looked up in
' praticien. Choosing an item reopens rs on the single remplacant row whose ident equals the
' item's Tag. Cancelling rewinds rs and sets moderemplacement to -99. rs must already be open
' before the form loads, because Load calls MoveFirst on it.
Imports DAO
Friend Class choixremplace
    Inherits System.Windows.Forms.Form


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim sql As String
        ' With nothing selected, the click does nothing: rs is left as it was and the form stays
        ' open.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        If Not (rs Is Nothing) Then
            rs.Close()
            rs = Nothing
        End If
        ' Tag holds the row's ident field and is concatenated without quotes, so ident is compared
        ' as a number.
        sql = "select * from remplacant where ident =" & ListView1.SelectedItems(0).Tag & " order by ident"
        rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Me.Close()

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Rewinds rs so the caller reads it from its first row again.
        rs.MoveFirst()
        moderemplacement = -99
        Me.Close()
    End Sub

    Private Sub choixremplace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        rs.MoveFirst()
        ' Alimente la listview
        ListView1.Items.Clear()
        Dim ok As Boolean
        Dim ItmX As ListViewItem
        Dim dernieresituat As String
        Dim sql As String
        Dim rs2 As Recordset
        Do Until rs.EOF
            ok = False
            Try
                ' If reading or checking the dates throws, the row is still listed rather than
                ' hidden.
                dernieresituat = videsinull(rs.Fields("datesremplacement"))
                Dim RemplacementAutorise As Boolean = remplacementautoriseunjour(dernieresituat)
                If RemplacementAutorise Then ok = True
            Catch ex As Exception
                ok = True
            End Try
            If ok Then
                ItmX = ListView1.Items.Add("")
                ItmX.Text = rs.Fields("identremplace").Value
                ItmX.Tag = rs.Fields("ident").Value
                ' A fresh item holds only its own text as subitem 0, so the Insert branch normally
                ' runs.
                If ItmX.SubItems.Count > 1 Then
                    ItmX.SubItems(1).Text = rs.Fields("situationremplace").Value
                Else
                    ItmX.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, rs.Fields("situationremplace").Value))
                End If
                'Recherche du praticien
                sql = "select * from praticien where noidentfac = '" & Replace(Left(rs.Fields("identremplace").Value, 8), "'", "''") & "' and idps=" & Trim(Str(rs.Fields("IdPS").Value))
                ' The first 8 characters of identremplace, with quotes doubled, are matched
                ' together with IdPS. When no practitioner is found, columns 2 and 3 are left
                ' empty.
                rs2 = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If rs2.EOF And rs2.BOF Then
                Else
                    If ItmX.SubItems.Count > 2 Then
                        ItmX.SubItems(2).Text = rs2.Fields("nomps").Value
                    Else
                        ItmX.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, rs2.Fields("nomps").Value))
                    End If
                    If ItmX.SubItems.Count > 3 Then
                        ItmX.SubItems(3).Text = rs2.Fields("prenomps").Value
                    Else
                        ItmX.SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, rs2.Fields("prenomps").Value))
                    End If
                End If
                rs2.Close()
                rs2 = Nothing
            End If
            rs.MoveNext()
        Loop
        ' A single remaining row is preselected, so Command1 can confirm it at once.
        If ListView1.Items.Count = 1 Then
            ListView1.Items.Item(0).Selected = True
            ListView1.Select()
        End If
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub
End Class
