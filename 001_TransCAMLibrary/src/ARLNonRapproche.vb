' Lists received ARL entries with emitter type 99 that have a matching Stockage_SCOR row, and
' opens their files on double-click. rafraichirListe fills the list and stores each row's
' reception code in dictArl, keyed by the index kept in the row's Tag. The double-click handler
' reads that Tag back, gets the file path from RECEPTION_ARL, and opens either the ETA counterpart
' or the file itself, depending on the column clicked.
Option Compare Text
Imports DAO

Public Class ARLNonRapproche
    ''' <summary>
    ''' Maps each row's Tag (its insertion index) to ARL_CODE_RECEPTION. It is cleared on every
    ''' refresh, so the keys start again at 0.
    ''' </summary>
    Private dictArl As New Dictionary(Of Integer, Integer)

    Private Sub ARLNonRapproche_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ListView1.Clear()
        ListView1.Font = New Font("Arial", 12, FontStyle.Regular)
        ListView1.Columns.Add("Date", 200, HorizontalAlignment.Left)
        ListView1.Columns.Add("Sujet", 400, HorizontalAlignment.Left)
        ListView1.Columns.Add("SMTP", 80, HorizontalAlignment.Left)
        ListView1.Columns.Add("ZIP", 80, HorizontalAlignment.Left)
        ListView1.View = View.Details
        ListView1.FullRowSelect = True

        rafraichirListe()
    End Sub
    Private Sub rafraichirListe()
        Dim rs, rs2 As Recordset
        Dim itm As ListViewItem
        ListView1.Items.Clear()
        dictArl.Clear()

        rs = bdd.OpenRecordset("SELECT * FROM ARL WHERE ARL_TYPE_EMETTEUR = 99")
        Do Until rs.EOF
            ' An ARL is shown only when a Stockage_SCOR row references its ARL_NUMERO. This query
            ' runs once for every ARL row.
            rs2 = bdd.OpenRecordset("SELECT * FROM Stockage_SCOR WHERE SSCOR_ENV_CODE_ARL = " & rs.Fields("ARL_NUMERO").Value)
            If Not rs2.EOF Then
                itm = New ListViewItem(Teleservices.fonctionsCommunes.videsinull(rs.Fields("ARL_DATE_RECEPT")))
                itm.SubItems.Add(rs.Fields("ARL_LIBELLE_TRAIT").Value)
                ' The Tag on each "X" cell tells the double-click handler which action the clicked
                ' column triggers.
                itm.SubItems.Add("X").Tag = "SMTP"
                itm.SubItems.Add("X").Tag = "ZIP"
                With ListView1.Items.Add(itm)
                    ' Tag is read from Count after Add, so the first row gets 0 and the second
                    ' gets 1. The Tag stays with the item when Sort reorders the rows, so the
                    ' dictArl lookup stays valid.
                    .Tag = ListView1.Items.Count - 1
                    dictArl.Add(.Tag, rs.Fields("ARL_CODE_RECEPTION").Value)
                End With
            End If
            rs2.Close()
            rs.MoveNext()
        Loop
        rs.Close()
        ListView1.Update()
        ' Sorting happens only after every row and its Tag exist, so the new order does not change
        ' the keys stored in dictArl.
        ListView1.Sorting = SortOrder.Descending
        ListView1.ListViewItemSorter = New Teleservices.frmTracesINS.ListViewItemComparer(0)
        ListView1.Sort()
        Me.Refresh()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        Dim rs As Recordset
        Dim litm As ListViewItem.ListViewSubItem
        Dim itm As ListViewItem
        Dim numérodanscomptea As Integer
        Dim chemin As String
        ' HitTest returns both the row and the sub-item under the cursor, so the column that was
        ' clicked decides which file opens.
        Dim ht As ListViewHitTestInfo = CType(sender, ListView).HitTest(e.Location)
        litm = ht.SubItem
        itm = ht.Item


        If Not itm Is Nothing Then

            numérodanscomptea = dictArl.Item(itm.Tag)

            rs = bdd.OpenRecordset("SELECT * FROM RECEPTION_ARL WHERE REC_CODE = " & numérodanscomptea)
            If Not rs.EOF Then
                chemin = rs.Fields("REC_CHEMIN_FICHIER").Value
                If litm.Tag = "SMTP" Then
                    ' For an SMTP click, the ARL path is redirected to the ETA folder, e.g.
                    ' .../In/ARL/x becomes .../In/ETA/x.
                    chemin = chemin.Replace("In/ARL", "In/ETA")

                    ' fisipad is launched only when both the program and the target file exist.
                    ' Otherwise notepad gets the path without any existence check.
                    If Dir("c:\transCAM\fisipad.exe") <> "" Then
                        If Dir(chemin) <> "" Then
                            Shell("c:\transCAM\fisipad.exe """ & chemin & """", vbMaximizedFocus)
                        End If
                    Else
                        Dim monProcess = New System.Diagnostics.Process()
                        monProcess.StartInfo.FileName = "notepad"
                        monProcess.StartInfo.Arguments = chemin
                        monProcess.EnableRaisingEvents = False
                        monProcess.Start()
                    End If
                Else
                    ' Any other column starts the stored path directly, so the system opens it
                    ' with its associated program.
                    Dim monProcess = New System.Diagnostics.Process()
                    monProcess.StartInfo.FileName = chemin
                    monProcess.EnableRaisingEvents = False
                    monProcess.Start()
                End If
            End If
            rs.Close()
        End If


    End Sub

End Class
