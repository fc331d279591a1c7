' Loads everything stored for the prestation code typed into Text1 when that box loses focus, and
' fills the tariff, label, classification, flags and age limits on the form. The code is
' uppercased and checked first. A tariff is then looked up in prixprest through six queries that
' relax the zone, convention, specialty and date filters in turn. The prestations, prestadiv and
' prestaqual tables each either fill their controls from the first matching row or reset those
' controls to fixed defaults when no row matches. The specialty, zone and convention come from the
' current situcps(situec) row, and the form-level recordsets rsts, rspe, rspr, rspd and rspq are
' closed before reuse and stay open after the handler ends.
Option Compare Text
Partial Friend Class Formcreateacte
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Private Sub Text1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Leave
        ' Raised at the start of the load and lowered as the last statement of a run that reaches
        ' the end.
        enchargement = True
        ' Rschoix is reused for the three combo lists in turn; RsT153 serves only the final
        ' existence test.
        Dim Rschoix As DAO.Recordset
        Dim RsT153 As DAO.Recordset
        Dim dataact As Date

        ' An empty code is refused only when enquite is False. When enquite is True every lookup
        ' below runs with an empty prestation.
        If Text1.Text = "" And enquite = False Then
            MsgBox("Vous devez entrer une prestation")
            Text1.Focus()
            Exit Sub
        End If
        ' The code is uppercased before any check or query, so the box and every query below see
        ' the same form of the code.
        Text1.Text = UCase(Text1.Text)
        ' Codes beginning with ID, IK or IF are refused and the box is emptied. For example "if3"
        ' becomes "IF3", its prefix matches "IF", and no lookup runs.
        If UCase(Microsoft.VisualBasic.Left(Text1.Text, 2)) = "ID" Or UCase(Microsoft.VisualBasic.Left(Text1.Text, 2)) = "IK" Or UCase(Microsoft.VisualBasic.Left(Text1.Text, 2)) = "IF" Then
            MsgBox("Vous ne pouvez mettre à jour les tarifs de déplacement ici. Mettre à jour par tarifs SS et personnels")
            Text1.Text = ""
            Text1.Focus()
            Exit Sub
        End If
        ' Check20 is cleared on every load that gets past validation.
        Check20.CheckState = System.Windows.Forms.CheckState.Unchecked

        ' Text6 receives today's date as day, month, year.
        Text6.Text = VB6.Format(Now, "dd/mm/yyyy")
        ' The tariff recordset of the previous load is released so that rsts can be reopened.
        If Not rsts Is Nothing Then
            rsts.Close()
            rsts = Nothing
        End If

        ' A single timestamp drives every date filter, so the dated queries all test validity
        ' against the same day.
        dataact = DateTime.Now
        ' Step one of six matches exactly on the specialty (field 13), tariff zone (field 14) and
        ' convention (field 12) of the current situcps row, with a validity period covering today.
        ' Val with "#0" turns "07" into 7. Zone and convention go in unquoted and must be numeric.
        ' Access date literals are month first, so the fifth of March reads #03/05/yyyy#. The
        ' latest debutvalid comes first.
        sqlstr = "select * from prixprest" & posteuro & " where specia=" & VB6.Format(Val(situcps(situec).Fields(13)), "#0") & " and zonetarif=" & situcps(situec).Fields(14) & " and convention=" & situcps(situec).Fields(12) & " and prestation='" & Replace(Trim(Text1.Text), "'", "''") & "' AND debutvalid <= #" & Format(dataact, "MM/dd/yyyy") & "# and finvalid >= #" & Format(dataact, "MM/dd/yyyy") & "#order by debutvalid desc"
        rsts = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' EOF and BOF together mean no rows. Each later block runs only when every earlier step
        ' was empty, and it closes the empty recordset before the next query.
        If rsts.EOF And rsts.BOF Then
            rsts.Close()
            rsts = Nothing

            ' Step two keeps the specialty and today's validity but drops the zone and convention.
            sqlstr = "select * from prixprest" & posteuro & " where specia=" & VB6.Format(Val(situcps(situec).Fields(13)), "#0") & " and prestation='" & Replace(Trim(Text1.Text), "'", "''") & "' AND debutvalid <= #" & Format(dataact, "MM/dd/yyyy") & "# and finvalid >= #" & Format(dataact, "MM/dd/yyyy") & "#order by debutvalid desc"
            rsts = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        End If
        If rsts.EOF And rsts.BOF Then
            rsts.Close()
            rsts = Nothing

            ' Step three tries rows with specia=0 that are valid today, for a code with no tariff
            ' under the current specialty.
            sqlstr = "select * from prixprest" & posteuro & " where specia=0 and prestation='" & Replace(Trim(Text1.Text), "'", "''") & "' AND debutvalid <= #" & Format(dataact, "MM/dd/yyyy") & "# and finvalid >= #" & Format(dataact, "MM/dd/yyyy") & "#order by debutvalid desc"
            rsts = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If
        If rsts.EOF And rsts.BOF Then
            rsts.Close()
            rsts = Nothing

            ' Steps four to six repeat steps one to three without any date filter. A tariff
            ' outside its validity period is then shown rather than none, with the latest start
            ' date first.
            sqlstr = "select * from prixprest" & posteuro & " where specia=" & VB6.Format(Val(situcps(situec).Fields(13)), "#0") & " and zonetarif=" & situcps(situec).Fields(14) & " and convention=" & situcps(situec).Fields(12) & " and prestation='" & Replace(Trim(Text1.Text), "'", "''") & "' order by debutvalid desc"
            rsts = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If
        If rsts.EOF And rsts.BOF Then
            rsts.Close()
            rsts = Nothing

            ' Step five matches on the specialty only, for any date.
            sqlstr = "select * from prixprest" & posteuro & " where specia=" & VB6.Format(Val(situcps(situec).Fields(13)), "#0") & " and prestation='" & Replace(Trim(Text1.Text), "'", "''") & "' order by debutvalid desc"
            rsts = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If
        If rsts.EOF And rsts.BOF Then
            rsts.Close()
            rsts = Nothing

            ' Step six matches on specia=0 for any date. rsts can still be empty after it.
            sqlstr = "select * from prixprest" & posteuro & " where specia=0 and prestation='" & Replace(Trim(Text1.Text), "'", "''") & "' order by debutvalid desc"
            rsts = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If

        ' Only the first row is read, which is the latest debutvalid of the step that matched.
        ' Nulls become zero through zerorsinull, and the two surcharges get two decimals, so 3
        ' shows as 3.00 with the locale's decimal separator.
        If Not (rsts.EOF And rsts.BOF) Then
            Text3.Text = MontantPoint2Virgule(zerorsinull(rsts.Fields("prixconv")))
            Text4.Text = VB6.Format(MontantPoint2Virgule(zerorsinull(rsts.Fields("majordjf"))), "######0.00")
            Text5.Text = VB6.Format(MontantPoint2Virgule(zerorsinull(rsts.Fields("majornuit"))), "######0.00")
        Else
            ' When no tariff is found, the amount boxes are emptied rather than set to zero.
            Text3.Text = ""
            Text4.Text = ""
            Text5.Text = ""
        End If


        ' The specialty is built the same way but compared as quoted text, so "07" is looked up as
        ' '7'.
        sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & VB6.Format(Val(situcps(situec).Fields(13)), "#0") & "' and acte_saisi='" & Replace(Trim(Text1.Text), "'", "''") & "'"
        ' The earlier rspe is closed before it is reopened. The new one remains open after the
        ' handler.
        If Not rspe Is Nothing Then rspe.Close()
        rspe = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rspe.EOF And rspe.BOF) Then
        Else
        End If

        ' The master row supplies the label, two flags, the type and three classification values.
        ' rspr stays open so those values can be read after the combo lists are rebuilt.
        sqlstr = "select * from prestations where code='" & Replace(Trim(Text1.Text), "'", "''") & "'"
        If Not rspr Is Nothing Then rspr.Close()
        rspr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rspr.EOF And rspr.BOF) Then
            Text2.Text = videsinull(rspr.Fields("libelle"))
            Check22.CheckState = unsitrue(rspr.Fields("nonsoumisemtm"))
            ' Option Compare Text makes lowercase letters match too. An empty type is treated as
            ' A. An unrecognised letter shows a message and selects Option3.
            Select Case videsinull(rspr.Fields("Type"))
                Case "A", ""
                    Option3.Checked = True
                Case "S"
                    Option4.Checked = True
                Case "D"
                    Option5.Checked = True
                Case "K"
                    Option6.Checked = True
                Case Else
                    MsgBox("Type de prestation invalide ... changée en acte support")
                    Option3.Checked = True
            End Select
        Else
            ' When the code is absent from prestations, the label is cleared, Option3 is chosen
            ' and Check22 is unchecked.
            Text2.Text = ""
            Option3.Checked = True
            Check22.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        ' All three combo lists are rebuilt on each load from the distinct values across the whole
        ' prestations table. Blank and null values are skipped.
        Combonomenc.Items.Clear()
        Combonomenc.Text = ""
        sqlstr = "select distinct typenomenclature from prestations order by typenomenclature"
        Rschoix = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (Rschoix.EOF And Rschoix.BOF) Then
            While Not Rschoix.EOF
                If videsinull(Rschoix.Fields("typenomenclature")) <> "" Then Combonomenc.Items.Add(Rschoix.Fields("typenomenclature").Value)
                Rschoix.MoveNext()
            End While

        End If
        ' Each temporary recordset is closed before Rschoix is reassigned for the next list.
        Rschoix.Close()
        Rschoix = Nothing
        ' The second list follows the same pattern, built from groupefonctgeneral.
        Combogfg.Items.Clear()
        Combogfg.Text = ""
        sqlstr = "select distinct groupefonctgeneral from prestations order by groupefonctgeneral"
        Rschoix = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (Rschoix.EOF And Rschoix.BOF) Then
            While Not Rschoix.EOF
                If videsinull(Rschoix.Fields("groupefonctgeneral")) <> "" Then Combogfg.Items.Add(Rschoix.Fields("groupefonctgeneral").Value)
                Rschoix.MoveNext()
            End While

        End If
        Rschoix.Close()
        Rschoix = Nothing
        ' The third list follows the same pattern, built from groupefonctdetail.
        Combogfd.Items.Clear()
        Combogfd.Text = ""
        sqlstr = "select distinct groupefonctdetail from prestations order by groupefonctdetail"
        Rschoix = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (Rschoix.EOF And Rschoix.BOF) Then
            While Not Rschoix.EOF
                If videsinull(Rschoix.Fields("groupefonctdetail")) <> "" Then Combogfd.Items.Add(Rschoix.Fields("groupefonctdetail").Value)
                Rschoix.MoveNext()
            End While
        End If
        Rschoix.Close()
        Rschoix = Nothing

        ' The combo values are set only after the lists are rebuilt, since the earlier Items.Clear
        ' and Text="" would otherwise erase them. Without a prestations row the combos remain
        ' blank.
        If Not (rspr.EOF And rspr.BOF) Then
            Check28.CheckState = unsitrue(rspr.Fields("codageaffine"))
            Combonomenc.Text = videsinull(rspr.Fields("typenomenclature"))
            Combogfg.Text = videsinull(rspr.Fields("groupefonctgeneral"))
            Combogfd.Text = videsinull(rspr.Fields("groupefonctdetail"))

        End If

        ' prestadiv holds the per-prestation settings, and only its first matching row is used.
        sqlstr = "select * from prestadiv where codeprestation='" & Replace(Trim(Text1.Text), "'", "''") & "'"
        If Not rspd Is Nothing Then rspd.Close()
        rspd = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rspd.EOF And rspd.BOF) Then
            Checksmg.CheckState = unsitrue(rspd.Fields("actnatassmg"))
            ' Null rates become zero through zerorsinull before they are shown in Text9 and
            ' Text10.
            Text9.Text = zerorsinull(rspd.Fields("trtheorRGA"))
            Text10.Text = zerorsinull(rspd.Fields("trtheorCRPCEN"))

            ' Each flag is text, and only "O" ticks its control. Any other value, including null
            ' after videsinull, leaves it unchecked.
            If UCase(videsinull(rspd.Fields("inddepl"))) = "O" Then
                Check1.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspd.Fields("actnatass"))) = "O" Then
                Check2.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspd.Fields("actnatasm"))) = "O" Then
                Check3.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspd.Fields("actnatasat"))) = "O" Then
                Check4.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspd.Fields("majnuit"))) = "O" Then
                Check6.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check6.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            ' A prescription of "O" selects Option1 and anything else Option2, so one of the two
            ' is always set.
            If UCase(videsinull(rspd.Fields("prescription"))) = "O" Then
                Option1.Checked = True
            Else
                Option2.Checked = True
            End If
            ' A coefficient of "O" enables the min and max boxes and shows them with two decimals,
            ' so 2 appears as 2.00. Otherwise the boxes are disabled and cleared, so nothing from
            ' the previous code remains.
            If UCase(videsinull(rspd.Fields("coefficient"))) = "O" Then
                Check5.CheckState = System.Windows.Forms.CheckState.Checked
                Text7.Enabled = True
                Text8.Enabled = True
                Text7.Text = VB6.Format(MontantPoint2Virgule(videsinull(rspd.Fields("coefmin"))), "###0.00")
                Text8.Text = VB6.Format(MontantPoint2Virgule(videsinull(rspd.Fields("coefmax"))), "###0.00")
            Else
                Check5.CheckState = System.Windows.Forms.CheckState.Unchecked
                Text7.Enabled = False
                Text8.Enabled = False
                Text7.Text = ""
                Text8.Text = ""
            End If
            ' CBool throws on a null field, so SDSMG must hold a value. Check27 is unchecked
            ' when SDSMG is false or no prestadiv row exists.
            If CBool(rspd.Fields("SDSMG").Value) Then
                Check27.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check27.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
        Else
            ' When there is no prestadiv row, defaults are used. A typps of "R" gives rates of 70
            ' and 85, and any other value 60 and 80. Check2 to Check4 are ticked, and Check1,
            ' Check5, Check6 and Check27 are cleared.
            Checksmg.CheckState = System.Windows.Forms.CheckState.Checked
            If typps = "R" Then
                Text9.Text = "70"
                Text10.Text = "85"
            Else
                Text9.Text = "60"
                Text10.Text = "80"
            End If

            Check2.CheckState = System.Windows.Forms.CheckState.Checked
            Check3.CheckState = System.Windows.Forms.CheckState.Checked
            Check4.CheckState = System.Windows.Forms.CheckState.Checked
            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check6.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check5.CheckState = System.Windows.Forms.CheckState.Unchecked
            Text7.Enabled = False
            Text8.Enabled = False
            Text7.Text = ""
            Text8.Text = ""
            Check27.CheckState = System.Windows.Forms.CheckState.Unchecked
            ' When typps is "A", Option1 is chosen; otherwise Option2.
            If typps = "A" Then
                Option1.Checked = True
            Else
                Option2.Checked = True
            End If
        End If

        ' The prestaqual row fills thirteen beneficiary-category checks, four checks read through
        ' CBool and four age limits.
        sqlstr = "select * from prestaqual where codeprestation='" & Replace(Trim(Text1.Text), "'", "''") & "'"
        If Not rspq Is Nothing Then rspq.Close()
        rspq = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rspq.EOF And rspq.BOF) Then
            ' The videsinull string is converted implicitly to Boolean. The field must hold a
            ' Boolean word or a number: "0" unchecks, "1" or "-1" checks, and other text raises
            ' InvalidCastException. The same rule applies to each check through Check19.
            If UCase(videsinull(rspq.Fields("conjointdivorce"))) Then
                Check7.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check7.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("conjoint"))) Then
                Check8.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check8.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("concubin"))) Then
                Check9.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check9.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("collateral"))) Then
                Check10.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check10.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("assure"))) Then
                Check11.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check11.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("conjointsepare"))) Then
                Check12.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check12.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            If UCase(videsinull(rspq.Fields("nonremb"))) Then
                Check13.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check13.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("entente"))) Then
                Check14.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check14.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            If UCase(videsinull(rspq.Fields("exigence"))) Then
                Check15.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check15.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("deplanp"))) Then
                Check16.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check16.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("conjointveuf"))) Then
                Check17.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check17.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("enfant"))) Then
                Check18.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check18.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If UCase(videsinull(rspq.Fields("autreayantdroit"))) Then
                Check19.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check19.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            ' da, dm, daed and dmde go straight to CBool, so a null in any of them throws. These
            ' columns must be filled in every prestaqual row.
            If CBool(rspq.Fields("da").Value) Then
                Check23.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check23.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If CBool(rspq.Fields("dm").Value) Then
                Check24.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check24.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If CBool(rspq.Fields("daed").Value) Then
                Check25.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check25.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If CBool(rspq.Fields("dmde").Value) Then
                Check26.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Check26.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            ' A null age gives an empty box. Otherwise Str prefixes a non-negative number with a
            ' space that Trim then strips, so 65 becomes " 65" and then "65".
            If IsDBNull(rspq.Fields("ageminm").Value) Then
                Text11.Text = ""
            Else
                Text11.Text = Trim(Str(rspq.Fields("ageminm").Value))
            End If
            If IsDBNull(rspq.Fields("agemina").Value) Then
                Text12.Text = ""
            Else
                Text12.Text = Trim(Str(rspq.Fields("agemina").Value))
            End If
            If IsDBNull(rspq.Fields("agemaxm").Value) Then
                Text13.Text = ""
            Else
                Text13.Text = Trim(Str(rspq.Fields("agemaxm").Value))
            End If
            If IsDBNull(rspq.Fields("agemaxa").Value) Then
                Text14.Text = ""
            Else
                Text14.Text = Trim(Str(rspq.Fields("agemaxa").Value))
            End If
        Else
            ' When there is no prestaqual row, defaults are used. Check14 and Check16 are
            ' unchecked, the other beneficiary checks are ticked, the four CBool-driven checks are
            ' cleared and the ages are blank.
            Check7.CheckState = System.Windows.Forms.CheckState.Checked
            Check8.CheckState = System.Windows.Forms.CheckState.Checked
            Check9.CheckState = System.Windows.Forms.CheckState.Checked
            Check10.CheckState = System.Windows.Forms.CheckState.Checked
            Check11.CheckState = System.Windows.Forms.CheckState.Checked
            Check12.CheckState = System.Windows.Forms.CheckState.Checked
            Check13.CheckState = System.Windows.Forms.CheckState.Checked
            Check14.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check15.CheckState = System.Windows.Forms.CheckState.Checked
            Check16.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check17.CheckState = System.Windows.Forms.CheckState.Checked
            Check18.CheckState = System.Windows.Forms.CheckState.Checked
            Check19.CheckState = System.Windows.Forms.CheckState.Checked
            Check23.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check24.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check25.CheckState = System.Windows.Forms.CheckState.Unchecked
            Check26.CheckState = System.Windows.Forms.CheckState.Unchecked
            Text11.Text = ""
            Text12.Text = ""
            Text13.Text = ""
            Text14.Text = ""
        End If


        ' CheckEXCLUPS is ticked when at least one T153 row exists for the code with acteccam,
        ' justifexo and natureassu all empty or null.
        sqlstr = "select * from T153 where prestation='" & Replace(Text1.Text, "'", "''") & "' and (acteccam='' or acteccam is null) and " & _
                "(justifexo='' or justifexo is null) and (natureassu='' or natureassu is null)"
        ' A read-only snapshot is enough for an existence test. It is closed at once, unlike the
        ' form-level recordsets.
        RsT153 = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If (RsT153.EOF And RsT153.BOF) Then
            CheckEXCLUPS.Checked = False
        Else
            CheckEXCLUPS.Checked = True
        End If
        RsT153.Close()
        RsT153 = Nothing
        ' Reached only by a run that passed both checks at the top.
        enchargement = False
    End Sub
#End Region
End Class
