Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The holidays of the jourferies table, one date a line (dd/mm/yyyy, the row's ident as item
''' data), as charger_liste_feries fills the list.
''' </summary>
Friend Class fjourferie
	Inherits System.Windows.Forms.Form

	Private Sub fjourferie_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		charger_liste_feries()
	End Sub

    Sub charger_liste_feries()

        Dim reqsql As String

        My.Forms.fjourferie.List1.Items.Clear()
        Dim rsfer As DAO.Recordset
        reqsql = "select * from jourferies order by dateferie"
        rsfer = bdd.OpenRecordset(reqsql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsfer.EOF And rsfer.BOF Then
        Else
            Do While rsfer.EOF = False
                ' Each line shows the date as dd/mm/yyyy and carries the row's ident as item data.
                ' The list is cleared first so a reload does not duplicate it.
                My.Forms.fjourferie.List1.Items.Add(New VB6.ListBoxItem(VB6.Format(rsfer.Fields("dateferie").Value, "dd/mm/yyyy"), rsfer.Fields("ident").Value))
                rsfer.MoveNext()
            Loop
        End If

        rsfer.Close()
        rsfer = Nothing

    End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
	End Sub
End Class
