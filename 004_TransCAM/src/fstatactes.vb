Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The statistics of the medical acts: the acts that the current practitioner's care sheets
''' stored (actes) between two dates, counted by code with their amount, and their printing
''' ("Statistiques d'actes").
''' </summary>
Friend Class fstatactes
	Inherits System.Windows.Forms.Form

	Private Sub fstatactes_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The printing takes each column's width from its title.
		Gridreb.Columns.Add("Col0", "Code acte")
		Gridreb.Columns.Add("Col1", "Nombre")
		Gridreb.Columns.Add("Col2", "Montant")
		Text1.Text = "01/01/" & Year(Now)
		Text2.Text = Now.ToString("dd/MM/yyyy")
		compterActes()
	End Sub

	Private Sub compterActes()
		Gridreb.Rows.Clear()
		If Not (IsDate(Text1.Text) And IsDate(Text2.Text)) Then Exit Sub
		Dim qd As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pps Long, pdebut DateTime, pfin DateTime; SELECT prestation, COUNT(*) AS nombre, SUM(prixacte) AS montant FROM actes WHERE idps = [pps] AND datefse >= [pdebut] AND datefse <= [pfin] GROUP BY prestation ORDER BY prestation")
		qd.Parameters("pps").Value = identtableprat
		qd.Parameters("pdebut").Value = CDate(Text1.Text)
		qd.Parameters("pfin").Value = CDate(Text2.Text)
		Dim rs As DAO.Recordset = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
		Do Until rs.EOF
			Gridreb.Rows.Add(videsinull(rs.Fields("prestation")), CStr(rs.Fields("nombre").Value), Format(zerorsinull(rs.Fields("montant")), "0.00"))
			rs.MoveNext()
		Loop
		rs.Close()
	End Sub

	Private Sub cmdCalculer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCalculer.Click
		compterActes()
	End Sub

	Private Sub cmdImprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImprimer.Click
		' Every act is printed: tabsel(i) is the grid's row i, row 0 being the titles.
		Dim tabsel(Gridreb.Rows.Count) As Boolean
		For i As Integer = 1 To Gridreb.Rows.Count
			tabsel(i) = True
		Next
		Interface_entree_librairie.impression_grille_selection(Gridreb, tabsel)
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
