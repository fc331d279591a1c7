' Lists the specialties and lets the user edit, per specialty, an exclusion flag, two optional age
' ranges and two durations (T18 rows for contexts 1 and 2). chargespecia fills List1 on load, and
' each selection change reloads the controls from the database. While that reload runs, the
' encours flag is set so the change handlers do not treat it as an edit. A user edit enables
' Command2, which runs controle, then enregistre, then reloads the selection.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class frmparspecia
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set to True by every edit handler and reset to False each time a specialty is reloaded.
	''' </summary>
	Dim modif As Boolean
	''' <summary>
	''' True only while List1_SelectedIndexChanged fills the controls, so the TextChanged and
	''' CheckStateChanged handlers ignore programmatic changes.
	''' </summary>
	Dim encours As Boolean
	
	''' <summary>
	''' Writes the controls back for the selected entry and assumes controle has already passed,
	''' since the duration boxes go through CDbl unchecked.
	''' </summary>
	Public Sub enregistre()
		Dim rs As DAO.Recordset
		Dim sql As String
		If List1.SelectedIndex < 0 Then Exit Sub
		' Item data "00" is the "Toutes spécialités" entry, which has no specialites row; for it
		' only the T18 durations are saved, with specialite 0.
		If VB6.GetItemData(List1, List1.SelectedIndex) <> "00" Then
			sql = "select * from specialites where code=" & VB6.GetItemData(List1, List1.SelectedIndex)
			rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
			If Not (rs.EOF And rs.EOF) Then
				' Edit/Update is only issued when the stored flag differs from the checkbox.
				If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
					If Not rs.Fields("excluparc").Value Then
						rs.Edit()
						rs.Fields("excluparc").Value = True
						rs.Update()
					End If
				Else
					If rs.Fields("excluparc").Value Then
						rs.Edit()
						rs.Fields("excluparc").Value = False
						rs.Update()
					End If
				End If
				' An unchecked box writes Null to both bounds; the loader decides the checkbox
				' state from whether adsagemin is Null.
				If Check2.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
					rs.Edit()
					rs.Fields("adsagemin").Value = Text3.Text
					rs.Fields("adsagemax").Value = Text4.Text
					rs.Update()
				Else
					rs.Edit()
					rs.Fields("adsagemin").Value = System.DBNull.Value
					rs.Fields("adsagemax").Value = System.DBNull.Value
					rs.Update()
				End If
				If Check3.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
					rs.Edit()
					' Text6 holds the minimum and Text5 the maximum, matching the loader and
					' controle.
					rs.Fields("hadsagemin").Value = Text6.Text
					rs.Fields("hadsagemax").Value = Text5.Text
					rs.Update()
				Else
					rs.Edit()
					rs.Fields("hadsagemin").Value = System.DBNull.Value
					rs.Fields("hadsagemax").Value = System.DBNull.Value
					rs.Update()
				End If
			End If
			rs.Close()
		End If
		
		' Upsert for context 1: no row with text adds one, a row with empty text deletes it,
		' otherwise durval is updated.
		sql = "select * from T18 where contexte=1 and specialite=" & VB6.GetItemData(List1, List1.SelectedIndex)
		rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
		If rs.EOF And rs.EOF Then
			If Text1.Text <> "" Then
				rs.AddNew()
				rs.Fields("contexte").Value = 1
				' Item data is zero-padded text, so Val(CStr("07")) stores 7 and "00" stores 0.
				rs.Fields("specialite").Value = Val(CStr(VB6.GetItemData(List1, List1.SelectedIndex)))
				rs.Fields("durval").Value = CDbl(Text1.Text)
				rs.Update()
			End If
		Else
			If Text1.Text = "" Then
				rs.Delete()
			Else
				rs.Edit()
				rs.Fields("durval").Value = CDbl(Text1.Text)
				rs.Update()
			End If
		End If
		rs.Close()
		' Same upsert for context 2, driven by Text2.
		sql = "select * from T18 where contexte=2 and specialite=" & VB6.GetItemData(List1, List1.SelectedIndex)
		rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
		If rs.EOF And rs.EOF Then
			If Text2.Text <> "" Then
				rs.AddNew()
				rs.Fields("contexte").Value = 2
				rs.Fields("specialite").Value = Val(CStr(VB6.GetItemData(List1, List1.SelectedIndex)))
				rs.Fields("durval").Value = CDbl(Text2.Text)
				rs.Update()
			End If
		Else
			If Text2.Text = "" Then
				rs.Delete()
			Else
				rs.Edit()
				rs.Fields("durval").Value = CDbl(Text2.Text)
				rs.Update()
			End If
		End If
		rs.Close()
		' Called after every save that gets past the selection check, including the "00" entry.
		EcrireParametre(bdd, "FORCAGET", 1)
	End Sub

    ''' <summary>
    ''' Returns False and shows a message at the first non-numeric field; empty duration boxes are
    ''' accepted and later mean "delete the row".
    ''' </summary>
    Public Function controle() As Boolean

        'teste la conformité de la saisie
        Dim retour As Boolean
        retour = True
        If Text1.Text <> "" Then
            If Not IsNumeric(Text1.Text) Then
                MsgBox("Entrez une durée valide pour le contexte particulier")
                retour = False
                GoTo FIN
            End If
        End If
        If Text2.Text <> "" Then
            If Not IsNumeric(Text2.Text) Then
                MsgBox("Entrez une durée valide pour le contexte particulier")
                retour = False
                GoTo FIN
            End If
        End If
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Empty bounds of a checked range default to 0 and 999, so a blank minimum with
            ' maximum 65 becomes 0–65.
            If Text3.Text = "" Then Text3.Text = 0
            If Text4.Text = "" Then Text4.Text = 999
            If Not IsNumeric(Text3.Text) Then
                MsgBox("Entrez un age valide")
                retour = False
                GoTo FIN
            End If
            If Not IsNumeric(Text4.Text) Then
                MsgBox("Entrez un age valide")
                retour = False
                GoTo FIN
            End If
        Else
            ' When the range is unchecked the boxes are cleared, matching the Nulls enregistre
            ' will write.
            Text3.Text = ""
            Text4.Text = ""
        End If
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Text6.Text = "" Then Text6.Text = 0
            If Text5.Text = "" Then Text5.Text = 999
            If Not IsNumeric(Text5.Text) Then
                MsgBox("Entrez un age valide")
                retour = False
                GoTo FIN
            End If
            If Not IsNumeric(Text6.Text) Then
                MsgBox("Entrez un age valide")
                retour = False
                GoTo FIN
            End If
        Else
            Text5.Text = ""
            Text6.Text = ""
        End If
' Every failure jumps here so retour is returned unchanged after the first message.
FIN:
        controle = retour

    End Function
	
	''' <summary>
	''' Rebuilds List1 with the "all" entry first, then one entry per specialty sorted by code, each
	''' keyed by its code formatted as two digits.
	''' </summary>
	Public Sub chargespecia()
		Dim rs As DAO.Recordset
		Dim sql As String
		' Local index of the entry to preselect; it shadows the form's encours flag inside this
		' method.
		Dim encours As Short
		
		List1.Items.Clear()
		List1.Items.Add(New VB6.ListBoxItem("   Toutes spécialités", "00"))
		sql = "select * from specialites order by code"
		rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
		If rs.EOF And rs.EOF Then
			MsgBox("Aucune spécialité n'existe")
			' The form closes when the specialites table is empty, and the loop is skipped.
			Me.Close()
			Exit Sub
		End If
		While Not rs.EOF
			List1.Items.Add(New VB6.ListBoxItem(VB6.Format(rs.Fields("code").Value, "00") & " " & Trim(rs.Fields("libelle").Value), VB6.Format(rs.Fields("code").Value, "00")))
			' Both sides are formatted "00", so code 7 and a stored value of 7 both compare as
			' "07".
			If VB6.Format(rs.Fields("code").Value, "00") = VB6.Format(situcps(situec).Fields(13), "00") Then encours = List1.Items.Count - 1
			rs.MoveNext()
		End While
		' The entry is selected only when a match was found past index 0, which fires
		' List1_SelectedIndexChanged to load it.
		If encours > 0 Then List1.SelectedIndex = encours
	End Sub
	
	''' <summary>
	''' Each checkbox edit enables saving, unless the change comes from a reload.
	''' </summary>
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
	
	Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
	
	Private Sub Check3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.CheckStateChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' The reload runs even when validation fails, so the controls return to the stored values
		' and pending edits are discarded.
		If controle = True Then enregistre()
		List1_SelectedIndexChanged(List1, New System.EventArgs())
	End Sub
	
	Private Sub frmparspecia_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		chargespecia()
	End Sub
	
	''' <summary>
	''' Fills the controls for the selected entry with encours raised, and leaves Command2 disabled
	''' until the next user edit.
	''' </summary>
	Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
		Dim sql As String
		Dim rs As DAO.Recordset
		
		modif = False
		encours = True
		Command2.Enabled = False
		If List1.SelectedIndex > -1 Then
			' The specialites fields exist only for real specialties; index 0 hides the exclusion
			' checkbox.
			If List1.SelectedIndex > 0 Then
				Check1.Visible = True
				Frame1.Visible = True
				Frame2.Visible = True
				Frame3.Visible = True
				sql = "select * from specialites where code=" & VB6.GetItemData(List1, List1.SelectedIndex)
				rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
				If rs.EOF And rs.EOF Then
				Else
					' An excluded specialty hides the three frames, and unchecking the box later
					' does not show them again until a reload.
					If rs.Fields("excluparc").Value Then
						Check1.CheckState = System.Windows.Forms.CheckState.Checked
						Frame1.Visible = False
						Frame2.Visible = False
						Frame3.Visible = False
					Else
						Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
						Frame1.Visible = True
						Frame2.Visible = True
						Frame3.Visible = True
					End If
					' Only adsagemin is tested for Null; adsagemax goes through videsinull either
					' way.
					If IsDBNull(rs.Fields("adsagemin").Value) Then
						Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
						Text3.Text = ""
						Text4.Text = ""
					Else
						Check2.CheckState = System.Windows.Forms.CheckState.Checked
						Text3.Text = videsinull(rs.Fields("adsagemin"))
						Text4.Text = videsinull(rs.Fields("adsagemax"))
					End If
					If IsDBNull(rs.Fields("hadsagemin").Value) Then
						Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
						Text6.Text = ""
						Text5.Text = ""
					Else
						Check3.CheckState = System.Windows.Forms.CheckState.Checked
						Text6.Text = videsinull(rs.Fields("hadsagemin"))
						Text5.Text = videsinull(rs.Fields("hadsagemax"))
					End If
				End If
				rs.Close()
			Else
				Check1.Visible = False
			End If
			
			' Text1 is shown only when the item data is exactly "1"; otherwise it is cleared, and
			' an empty Text1 makes enregistre delete any context-1 row.
			If VB6.GetItemData(List1, List1.SelectedIndex) = "1" Then
				Label1.Visible = True
				Label2.Visible = True
				Text1.Visible = True
				sql = "select * from T18 where contexte=1 and specialite=" & VB6.GetItemData(List1, List1.SelectedIndex)
				rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
				If rs.EOF And rs.EOF Then
					Text1.Text = ""
				Else
					' Stored durations show with two decimals, so 2.5 appears as "2.50".
					Text1.Text = VB6.Format(rs.Fields("durval").Value, "#####0.00")
				End If
				rs.Close()
			Else
				Label1.Visible = False
				Label2.Visible = False
				Text1.Visible = False
				Text1.Text = ""
			End If
			' The context-2 duration loads for every entry, including "00".
			sql = "select * from T18 where contexte=2 and specialite=" & VB6.GetItemData(List1, List1.SelectedIndex)
			rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)
			If rs.EOF And rs.EOF Then
				Text2.Text = ""
			Else
				Text2.Text = VB6.Format(rs.Fields("durval").Value, "#####0.00")
			End If
			rs.Close()
		End If
		encours = False
	End Sub
	
	''' <summary>
	''' Each text box edit enables saving, unless the change comes from a reload.
	''' </summary>
	Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
	
	Private Sub Text2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.TextChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
	
	Private Sub Text3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text3.TextChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
	
	Private Sub Text4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.TextChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
	
	Private Sub Text5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text5.TextChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
	
	Private Sub Text6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text6.TextChanged
		If encours = True Then Exit Sub
		modif = True
		Command2.Enabled = True
	End Sub
End Class
