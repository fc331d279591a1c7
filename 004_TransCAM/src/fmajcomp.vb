Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The convention with a complementary insurer for one contract number (a row of mutuelles4):
''' opened with the contract in Text1, it shows the row when there is one; OK creates or updates
''' it, Annuler leaves the table as it was.
''' </summary>
Friend Class fmajcomp
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The row of the contract in Text1, for reading or writing.
	''' </summary>
	Private Function conventionDuContrat() As DAO.Recordset
		Dim qd As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pcontrat Text ( 255 ); SELECT * FROM mutuelles4 WHERE numcontrat = [pcontrat]")
		qd.Parameters("pcontrat").Value = Text1.Text
		Return qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
	End Function

	Private Sub fmajcomp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		If Text1.Text = "" Then Exit Sub
		Dim rs As DAO.Recordset = conventionDuContrat()
		If Not rs.EOF Then
			Text2.Text = videsinull(rs.Fields("libelleorganisme"))
			Text3.Text = videsinull(rs.Fields("Routage"))
			Text4.Text = videsinull(rs.Fields("hote"))
			Text5.Text = videsinull(rs.Fields("domaine"))
			Text6.Text = videsinull(rs.Fields("typeconvention"))
			Text7.Text = videsinull(rs.Fields("criteresecondaire"))
		End If
		rs.Close()
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If Trim(Text1.Text) = "" Then
			MsgBox("Le numéro de contrat est obligatoire", MsgBoxStyle.Exclamation)
			Exit Sub
		End If
		Dim rs As DAO.Recordset = conventionDuContrat()
		If rs.EOF Then
			rs.AddNew()
			rs.Fields("numcontrat").Value = Text1.Text
		Else
			rs.Edit()
		End If
		rs.Fields("libelleorganisme").Value = Text2.Text
		rs.Fields("Routage").Value = Text3.Text
		rs.Fields("hote").Value = Text4.Text
		rs.Fields("domaine").Value = Text5.Text
		rs.Fields("typeconvention").Value = Text6.Text
		rs.Fields("criteresecondaire").Value = Text7.Text
		rs.Update()
		rs.Close()
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
End Class
