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

	''' <summary>
	''' Fills the overseas rate list, then restores the rate choice from the general section of
	''' tcecini: tarifOM = 1 selects Optiontarif(1), and a missing key reads as 0, which selects
	''' Optiontarif(0). pratinouveau starts True, so Enregistrer adds a new row until a practitioner
	''' is chosen in List1.
	''' </summary>
	Private Sub frmps_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		listom.Items.Clear()
		listom.Items.Add("Antilles")
		listom.Items.Add("Guyane, Réunion")
		listom.Items.Add("Mayotte")
		If GetPrivateProfileint("general", "tarifOM", 0, tcecini) = 1 Then
			Optiontarif(1).Checked = True
			' The three flags are tested in order, so if more than one is 1 the last one wins. For
			' example, if both tarifantilles and tarifmayotte are 1, Mayotte ends up selected.
			' majprati resets all three before setting one, so at most one is 1 after a save.
			If GetPrivateProfileint("general", "tarifantilles", 0, tcecini) = 1 Then listom.SelectedIndex = 0
			If GetPrivateProfileint("general", "tarifguyanereunion", 0, tcecini) = 1 Then listom.SelectedIndex = 1
			If GetPrivateProfileint("general", "tarifmayotte", 0, tcecini) = 1 Then listom.SelectedIndex = 2
		Else
			Optiontarif(0).Checked = True
		End If
		' Loads List1 with each practitioner and their IdPS. No item is selected afterwards, so
		' the fields stay as the designer left them.
		chargercomboprati()
		pratinouveau = True
	End Sub

	''' <summary>
	''' Shows the row of the practitioner chosen (its IdPS is the item's data).
	''' </summary>
	Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
		' ClearSelected in cmdNouveau_Click and Items.Clear in chargercomboprati both raise this
		' event with index -1. Nothing must be loaded in that case.
		If List1.SelectedIndex < 0 Then Exit Sub
		' The IdPS is passed as a parameter rather than joined into the SQL. Its value comes from
		' the item data that chargercomboprati set.
		Dim qd As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pidps Long; SELECT * FROM praticien WHERE idps = [pidps]")
		qd.Parameters("pidps").Value = VB6.GetItemData(List1, List1.SelectedIndex)
		Dim rs As DAO.Recordset = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
		' If the row was deleted after the list was filled, the form keeps its fields and
		' pratinouveau unchanged.
		If rs.EOF Then
			rs.Close()
			Exit Sub
		End If
		' From here on, Enregistrer edits this row: majprati finds it again through the selected
		' item's IdPS.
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
		' The stored password is never shown. majprati writes motpass back only when the name
		' equals bloc1cps.Fields(5), so otherwise the password in the table is kept.
		motpass.Text = ""
		' The column holds "O" or "N" as written by majprati. Any other value, or Null, leaves the
		' box unchecked.
		Check1.Checked = videsinull(rs.Fields("optioncoordination")) = "O"
		' A date stored as 0 (30/12/1899) means none.
		Check2.Checked = DateInstallation(rs.Fields("datepreminstall"), Text1)
		Check3.Checked = DateInstallation(rs.Fields("dateinstallsm"), Text2)
		' The deactivation flag is stored per practitioner in tcecini, not in the table. Its key
		' is the identifier followed by "desactivee", so noidentfac "12345678" reads key
		' "12345678desactivee" in section general.
		Checkdesactive.Checked = GetPrivateProfileint("general", videsinull(rs.Fields("noidentfac")) & "desactivee", 0, tcecini) = 1
		rs.Close()
	End Sub

	''' <summary>
	''' Returns True and writes the date as day/month/year into zone only for a real date. Null,
	''' non-date values and the zero date all empty zone and return False.
	''' </summary>
	Private Function DateInstallation(ByVal champ As DAO.Field, ByVal zone As System.Windows.Forms.TextBox) As Boolean
		If IsDBNull(champ.Value) OrElse Not IsDate(champ.Value) OrElse CDate(champ.Value) = DateTime.FromOADate(0) Then
			zone.Text = ""
			Return False
		End If
		zone.Text = VB6.Format(champ.Value, "dd/mm/yyyy")
		Return True
	End Function

	''' <summary>
	''' Only controls placed directly on the form are cleared. The rate options and listom are not
	''' text boxes or check boxes, so the workstation's rate choice stays as it was.
	''' </summary>
	Private Sub cmdNouveau_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNouveau.Click
		Dim zone As System.Windows.Forms.Control
		' Clearing the selection first raises List1_SelectedIndexChanged with -1, which exits. The
		' fields emptied below are therefore not refilled.
		List1.ClearSelected()
		For Each zone In Me.Controls
			If TypeOf zone Is System.Windows.Forms.TextBox Then zone.Text = ""
			If TypeOf zone Is System.Windows.Forms.CheckBox Then CType(zone, System.Windows.Forms.CheckBox).Checked = False
		Next zone
		pratinouveau = True
	End Sub

	''' <summary>
	''' Nothing is written unless every check passes. Reloading the list drops the selection, so
	''' pratinouveau goes back to True and the next save adds a row unless a practitioner is chosen
	''' again.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If Not controleprati() Then Exit Sub
		majprati()
		chargercomboprati()
		pratinouveau = True
	End Sub

	Private Sub cmdFermer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFermer.Click
		Me.Close()
	End Sub

    ''' <summary>
    ''' Writes the form into a new row (pratinouveau) or into the selected practitioner's row. It
    ''' also copies several choices into globals and saves the rate and deactivation settings to
    ''' tcecini. It relies on controleprati having passed, because the date boxes go through CDate
    ''' unchecked.
    ''' </summary>
    Sub majprati()
        Dim recpr As DAO.Recordset
        Dim nn As Integer
        If pratinouveau Then
            sqlstr = "select * from praticien"
            recpr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            recpr.AddNew()
        Else
            sqlstr = "select * from praticien where idps=" & Trim(CStr(VB6.GetItemData(Me.List1, Me.List1.SelectedIndex))) & ""
            recpr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' If the row is gone, nothing is written at all, not even the tcecini settings.
            If recpr.EOF And recpr.BOF Then
                recpr.Close()
                recpr = Nothing
                Exit Sub
            End If
            recpr.MoveFirst()
            recpr.Edit()
        End If
        recpr.Fields("nomps").Value = Me.nomps.Text
        recpr.Fields("prenomps").Value = Me.prenomps.Text
        recpr.Fields("codecivilite").Value = Me.codecivilite.Text
        recpr.Fields("noidentfac").Value = Me.noidentfac.Text
        recpr.Fields("cleidentfac").Value = Me.cleidentfac.Text
        recpr.Fields("codconventionnel").Value = Me.codconvention.Text
        recpr.Fields("specialite").Value = Me.specialite.Text
        recpr.Fields("zonetarifaire").Value = Me.zonetarifaire.Text
        recpr.Fields("zoneik").Value = Me.zoneik.Text
        recpr.Fields("agrement1").Value = Me.agrement1.Text
        recpr.Fields("agrement2").Value = Me.agrement2.Text
        recpr.Fields("agrement3").Value = Me.agrement3.Text
        ' Besides the column, the globals medecinavecdepassementpourCMU and medecinreferent take
        ' the same value as the check boxes.
        If Me.depcmu.CheckState = CheckState.Checked Then
            recpr.Fields("depcmu").Value = True
            medecinavecdepassementpourCMU = True
        Else
            recpr.Fields("depcmu").Value = False
            medecinavecdepassementpourCMU = False
        End If
        If Me.referent.CheckState = CheckState.Checked Then
            recpr.Fields("referent").Value = True
            medecinreferent = True
        Else
            recpr.Fields("referent").Value = False
            medecinreferent = False
        End If

        If Me.nomps.Text = bloc1cps.Fields(5) Then
            recpr.Fields("Password").Value = Me.motpass.Text
        End If

        If pratinouveau Then
            ' The national identifier is the identifier followed by its key. For example,
            ' noidentfac "12345678" and cleidentfac "9" give noidentnat "123456789" and
            ' cleidentnat "9".
            recpr.Fields("noidentnat").Value = recpr.Fields("noidentfac").Value & recpr.Fields("cleidentfac").Value
            recpr.Fields("cleidentnat").Value = recpr.Fields("cleidentfac").Value
            recpr.Fields("typcarteps").Value = "0"
            recpr.Fields("typidentnat").Value = "0"
        End If

        If Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            recpr.Fields("optioncoordination").Value = "O"
            ' The global takes "O" or a space, while the column takes "O" or "N".
            optioncoordination.Value = "O"
        Else
            recpr.Fields("optioncoordination").Value = "N"
            optioncoordination.Value = " "
        End If

        If Me.Check2.CheckState = CheckState.Checked Then
            ' controleprati has already checked the text with IsDate. When unchecked, the zero
            ' date is stored, which DateInstallation reads back as no date.
            recpr.Fields("datepreminstall").Value = CDate(Me.Text1.Text)
            datepreminstall.Value = Me.Text1.Text
        Else
            recpr.Fields("datepreminstall").Value = DateTime.FromOADate(0)
            datepreminstall.Value = ""
        End If

        If Me.Check3.CheckState = CheckState.Checked Then
            recpr.Fields("dateinstallsm").Value = CDate(Me.Text2.Text)
            dateinstallsm.Value = Me.Text2.Text
        Else
            recpr.Fields("dateinstallsm").Value = DateTime.FromOADate(0)
            dateinstallsm.Value = ""
        End If

        ' reinitparcours is called before the row is saved, and its result has no effect.
        If Not Formsoin.FormSoin_Instance.reinitparcours() Then
        End If

        recpr.Update()
        ' Update leaves current the row that was current before AddNew; the new row is the dynaset's last.
        If pratinouveau Then recpr.MoveLast()

        ' Covers edited rows whose noidentnat is still empty and fills them the same way as a new
        ' row. New rows already got the value above, so this only runs for them if both parts were
        ' empty.
        If videsinull(recpr.Fields("noidentnat")) = "" Then
            recpr.Edit()
            recpr.Fields("noidentnat").Value = recpr.Fields("noidentfac").Value & recpr.Fields("cleidentfac").Value
            recpr.Fields("cleidentnat").Value = recpr.Fields("cleidentfac").Value
            recpr.Fields("typcarteps").Value = "0"
            recpr.Update()
        End If

        Dim sec1 As String
        Dim def1 As String
        Dim val1 As String
        val1 = "general"
        sec1 = "tarifantilles"
        def1 = "0"
        ' All three region flags are reset to 0 first, so only the region chosen below can be 1.
        nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
        val1 = "general"
        sec1 = "tarifguyanereunion"
        def1 = "0"
        nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
        val1 = "general"
        sec1 = "tarifmayotte"
        def1 = "0"
        nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
        ' tarifOM becomes 1 only if the overseas option is chosen and a region is selected. If the
        ' overseas option is chosen with no region, everything is 0, and the next load selects
        ' Optiontarif(0).
        If Me.Optiontarif(1).Checked = True And Me.listom.SelectedIndex > -1 Then
            val1 = "general"
            sec1 = "tarifOM"
            def1 = "1"
            nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
            Select Case Me.listom.SelectedIndex
                Case Is = 0
                    val1 = "general"
                    sec1 = "tarifantilles"
                    def1 = "1"
                    nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
                Case Is = 1
                    val1 = "general"
                    sec1 = "tarifguyanereunion"
                    def1 = "1"
                    nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
                Case Is = 2
                    val1 = "general"
                    sec1 = "tarifmayotte"
                    def1 = "1"
                    nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
            End Select
        Else
            val1 = "general"
            sec1 = "tarifOM"
            def1 = "0"
            nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
        End If

        ' The key is built from noidentfac as just saved. When the box is unchecked, 0 is written
        ' only if the flag was 1, so no key is created for a practitioner who was never
        ' deactivated.
        If Me.Checkdesactive.CheckState = CheckState.Checked Then
            val1 = "general"
            sec1 = videsinull(recpr.Fields("noidentfac")) & "desactivee"
            def1 = "1"
            nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
        Else
            val1 = "general"
            sec1 = videsinull(recpr.Fields("noidentfac")) & "desactivee"
            If GetPrivateProfileint(val1, sec1, 0, tcecini) = 1 Then
                nn = WritePrivateProfileString("general", videsinull(recpr.Fields("noidentfac")) & "desactivee", "0", tcecini)
            End If
        End If
        recpr.Close()
        recpr = Nothing
    End Sub

    ''' <summary>
    ''' Shows each practitioner as name followed by identifier and key in brackets, for example
    ''' "DUPONT (123456789)". The item data holds IdPS, which List1_SelectedIndexChanged and
    ''' majprati use. Rows with an empty name are left out.
    ''' </summary>
    Sub chargercomboprati()
        Dim recpr As DAO.Recordset
        Me.List1.Items.Clear()
        sqlstr = "select * from praticien"
        recpr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (recpr.EOF And recpr.BOF) Then
            recpr.MoveFirst()
            Do Until (recpr.EOF)
                If videsinull(recpr.Fields("nomps")) <> "" Then
                    Me.List1.Items.Add(recpr.Fields("nomps").Value & " (" & recpr.Fields("noidentfac").Value & recpr.Fields("cleidentfac").Value & ")")
                    VB6.SetItemData(Me.List1, Me.List1.Items.Count - 1, recpr.Fields("IdPS").Value)
                End If
                recpr.MoveNext()
            Loop
        End If
        recpr.Close()
        recpr = Nothing
    End Sub

    ''' <summary>
    ''' Runs the checks in order: the first failure shows its message and returns False, and True is
    ''' returned only after every check passes. The function has no declared type, so it returns an
    ''' Object that cmdOK_Click tests with Not.
    ''' </summary>
    Function controleprati()
        Dim recprat As DAO.Recordset, cle

        If Me.nomps.Text = "" Then
            MsgBox("Champ nom du praticien invalide")
            controleprati = False
            Exit Function
        End If
        If Me.prenomps.Text = "" Then
            MsgBox("Champ prénom du praticien invalide")
            controleprati = False
            Exit Function
        End If
        ' agrement1 must be present, numeric and at most 6. For example, "7" is refused, while "6"
        ' and "2" pass. No lower bound is checked.
        If Me.agrement1.Text = "" Then
            MsgBox("Premier champ agrément invalide")
            controleprati = False
            Exit Function
        End If
        If Me.agrement1.Text <> "" Then
            If Not (IsNumeric(Me.agrement1.Text)) Then
                MsgBox("Premier champ agrément invalide")
                controleprati = False
                Exit Function

            End If
            If Val(Me.agrement1.Text) > 6 Then
                MsgBox("Premier champ agrément invalide")
                controleprati = False
                Exit Function

            End If
        End If
        ' If donnps.controlecle returns a negative value, the identifier is still accepted when
        ' the same identifier and key appear as identremplacant in the remplacant table.
        cle = Me.noidentfac.Text & Me.cleidentfac.Text
        If donnps.controlecle(cle) < 0 Then
            Dim qdremp As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pident Text; select * from remplacant where identremplacant=pident")
            qdremp.Parameters("pident").Value = Me.noidentfac.Text & Me.cleidentfac.Text
            recprat = qdremp.OpenRecordset()
            If recprat.EOF And recprat.BOF Then
                MsgBox("Champ identification ou cle invalide")
                controleprati = False
                recprat.Close()
                recprat = Nothing
                Exit Function
            End If
            recprat.Close()
            recprat = Nothing
        End If

        If Not IsNumeric(Me.zonetarifaire.Text) Then
            MsgBox("Champ zone tarifaire invalide")
            controleprati = False
            Exit Function
        End If
        If Not IsNumeric(Me.zoneik.Text) Then
            MsgBox("Champ zone ik invalide")
            controleprati = False
            Exit Function
        End If
        ' Only the exact texts "0" to "3" are accepted, so " 1" or "01" is refused.
        If Me.codconvention.Text <> "0" And Me.codconvention.Text <> "1" And Me.codconvention.Text <> "2" And Me.codconvention.Text <> "3" Then
            MsgBox("Champ code convention du praticien invalide")
            controleprati = False
            Exit Function
        End If
        If Not IsNumeric(Me.specialite.Text) Then
            MsgBox("Le code spécialité doit être numérique")
            controleprati = False
            Exit Function
        End If
        ' The specialty must be between 1 and 80, and 50 is refused. For example, "80" passes,
        ' while "0", "81" and "50" fail.
        If Val(Me.specialite.Text) < 1 Or Val(Me.specialite.Text) > 80 Then
            MsgBox("Le code spécialité doit être compris entre 1 et 80")
            controleprati = False
            Exit Function
        End If
        If Val(Me.specialite.Text) = 50 Then
            MsgBox("La spécialité 50 (Pharmacie) est interdite")
            controleprati = False
            Exit Function
        End If

        If Not IsNumeric(Me.zonetarifaire.Text) Then
            MsgBox("La zone tarifaire doit être numérique")
            controleprati = False
            Exit Function
        End If
        ' Duplicates are looked for only when adding. A row is a duplicate if it has the same
        ' upper-cased name and first name and the same noidentfac.
        If pratinouveau Then
            sqlstr = "PARAMETERS pnom Text, pprenom Text, pident Text; select * from praticien where nomps=pnom and prenomps=pprenom and noidentfac=pident"
            Dim qdprat As DAO.QueryDef = bdd.CreateQueryDef("", sqlstr)
            qdprat.Parameters("pnom").Value = UCase(Me.nomps.Text)
            qdprat.Parameters("pprenom").Value = UCase(Me.prenomps.Text)
            qdprat.Parameters("pident").Value = Me.noidentfac.Text
            recprat = qdprat.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            If recprat.EOF And recprat.BOF Then
                'pas d'erreur
            Else
                MsgBox("Praticien déjà présent")
                controleprati = False
                recprat.Close()
                recprat = Nothing
                Exit Function
            End If
            recprat.Close()
            recprat = Nothing
        End If
        ' Each date is checked only when its box is checked, because majprati converts the text
        ' with CDate only in that case.
        If Me.Check2.CheckState = CheckState.Checked Then
            If Not IsDate(Me.Text1.Text) Then
                MsgBox("Date installation invalide")
                controleprati = False
                Exit Function
            End If
        End If
        If Me.Check3.CheckState = CheckState.Checked Then
            If Not IsDate(Me.Text2.Text) Then
                MsgBox("Date installation invalide")
                controleprati = False
                Exit Function
            End If
        End If
        If Me.Checkdesactive.CheckState = CheckState.Checked Then
            ' Refuses to deactivate the practitioner whose IdPS equals identtableprat. With no
            ' selection, for example a new practitioner, the check does not apply.
            If Me.List1.SelectedIndex > -1 AndAlso VB6.GetItemData(Me.List1, Me.List1.SelectedIndex) = identtableprat Then
                MsgBox("Vous ne pouvez pas vous désactiver vous-même" & vbCrLf & "Utilisez éventuellement une autre situation d'exercice")
                controleprati = False
                Exit Function
            End If
        End If
        controleprati = True
    End Function
End Class
