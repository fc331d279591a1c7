Option Compare Text
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' The practitioners of the praticien table: choosing one in the list shows his row, Nouveau
''' empties the fields for a new one, Enregistrer checks the fields (controleprati) and writes the
''' row and this workstation's settings (majprati).
''' </summary>
Friend Class frmps
	Inherits System.Windows.Forms.Form

	Private Sub frmps_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		listom.Items.Clear()
		listom.Items.Add("Antilles")
		listom.Items.Add("Guyane, Réunion")
		listom.Items.Add("Mayotte")
		If GetPrivateProfileint("general", "tarifOM", 0, tcecini) = 1 Then
			Optiontarif(1).Checked = True
			If GetPrivateProfileint("general", "tarifantilles", 0, tcecini) = 1 Then listom.SelectedIndex = 0
			If GetPrivateProfileint("general", "tarifguyanereunion", 0, tcecini) = 1 Then listom.SelectedIndex = 1
			If GetPrivateProfileint("general", "tarifmayotte", 0, tcecini) = 1 Then listom.SelectedIndex = 2
		Else
			Optiontarif(0).Checked = True
		End If
		chargercomboprati()
		pratinouveau = True
	End Sub

	''' <summary>
	''' Shows the row of the practitioner chosen (its IdPS is the item's data).
	''' </summary>
	Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
		If List1.SelectedIndex < 0 Then Exit Sub
		Dim qd As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pidps Long; SELECT * FROM praticien WHERE idps = [pidps]")
		qd.Parameters("pidps").Value = VB6.GetItemData(List1, List1.SelectedIndex)
		Dim rs As DAO.Recordset = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
		If rs.EOF Then
			rs.Close()
			Exit Sub
		End If
		pratinouveau = False
		nomps.Text = videsinull(rs.Fields("nomps"))
		prenomps.Text = videsinull(rs.Fields("prenomps"))
		codecivilite.Text = videsinull(rs.Fields("codecivilite"))
		noidentfac.Text = videsinull(rs.Fields("noidentfac"))
		cleidentfac.Text = videsinull(rs.Fields("cleidentfac"))
		codconvention.Text = videsinull(rs.Fields("codconventionnel"))
		specialite.Text = videsinull(rs.Fields("specialite"))
		zonetarifaire.Text = videsinull(rs.Fields("zonetarifaire"))
		zoneik.Text = videsinull(rs.Fields("zoneik"))
		agrement1.Text = videsinull(rs.Fields("agrement1"))
		agrement2.Text = videsinull(rs.Fields("agrement2"))
		agrement3.Text = videsinull(rs.Fields("agrement3"))
		depcmu.Checked = CBool(zerosinull(rs.Fields("depcmu")))
		referent.Checked = CBool(zerosinull(rs.Fields("referent")))
		motpass.Text = ""
		Check1.Checked = videsinull(rs.Fields("optioncoordination")) = "O"
		' A date stored as 0 (30/12/1899) means none.
		Check2.Checked = DateInstallation(rs.Fields("datepreminstall"), Text1)
		Check3.Checked = DateInstallation(rs.Fields("dateinstallsm"), Text2)
		Checkdesactive.Checked = GetPrivateProfileint("general", videsinull(rs.Fields("noidentfac")) & "desactivee", 0, tcecini) = 1
		rs.Close()
	End Sub

	Private Function DateInstallation(ByVal champ As DAO.Field, ByVal zone As System.Windows.Forms.TextBox) As Boolean
		If IsDBNull(champ.Value) OrElse Not IsDate(champ.Value) OrElse CDate(champ.Value) = DateTime.FromOADate(0) Then
			zone.Text = ""
			Return False
		End If
		zone.Text = VB6.Format(champ.Value, "dd/mm/yyyy")
		Return True
	End Function

	Private Sub cmdNouveau_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNouveau.Click
		Dim zone As System.Windows.Forms.Control
		List1.ClearSelected()
		For Each zone In Me.Controls
			If TypeOf zone Is System.Windows.Forms.TextBox Then zone.Text = ""
			If TypeOf zone Is System.Windows.Forms.CheckBox Then CType(zone, System.Windows.Forms.CheckBox).Checked = False
		Next zone
		pratinouveau = True
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If Not controleprati() Then Exit Sub
		majprati()
		chargercomboprati()
		pratinouveau = True
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub
End Class
