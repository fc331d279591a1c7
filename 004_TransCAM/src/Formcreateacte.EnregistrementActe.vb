' Validates the act-entry form and then saves one act across five recordsets that this handler
' expects to be already open: rsts (dated price rows), rspe, rspr, rspd and rspq. Every validation
' shows a message and exits before any write, so a rejected entry leaves all tables untouched.
' After the checks, the writes run in this order: price history, rspe price, rspr description,
' rspd characteristics, and rspq beneficiary and age rules. It then requeries SPrest.SP_Rs, adds
' or removes the act's plain T153 row according to CheckEXCLUPS, and sets the FORCAGEN/T/Z
' parameters when flagged. Finally it closes all five recordsets and the form.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class Formcreateacte
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Checks the form field by field, then writes each table as an edit of the current row when
	''' its recordset is not empty, or as a new row otherwise. Several text boxes are rewritten in
	''' place during validation, so later CDbl calls read the normalised values.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim rs As DAO.Recordset
        Dim rsnum As DAO.Recordset
        ' An ordinal comparison is needed because Option Compare Text makes the = and <> operators
        ' ignore case. With it, "abc" against UCase "ABC" differs and the entry is rejected.
        If Not String.Equals(UCase(Text1.Text), Text1.Text, StringComparison.Ordinal) Then
            MsgBox("Les actes saisis doivent être en majuscule")
            Exit Sub
        End If
        ' Each combo value is limited to 8 characters after trimming, and the same trimmed
        ' upper-case form is what gets stored in rspr. For example, "  NGAP  " passes with length
        ' 4.
        If Len(Trim(UCase(Combonomenc.Text))) > 8 Then
            MsgBox("Type de nomenclature invalide")
            Exit Sub
        End If
        If Len(Trim(UCase(Combogfg.Text))) > 8 Then
            MsgBox("Groupe fonctionnel invalide")
            Exit Sub
        End If
        If Len(Trim(UCase(Combogfd.Text))) > 8 Then
            MsgBox("Groupe fonctionnel invalide")
            Exit Sub
        End If

        ' Text3 is mandatory: an empty value skips the conversion and then fails IsNumeric. Text4
        ' and Text5, by contrast, default to "0".
        If Text3.Text <> "" Then
            Text3.Text = MontantPoint2Virgule(Text3.Text)
        End If
        If Not IsNumeric(Text3.Text) Then
            MsgBox("Prix invalide")
            Exit Sub
        End If
        If Text4.Text <> "" Then
            Text4.Text = MontantPoint2Virgule(Text4.Text)
            If Not IsNumeric(Text4.Text) Then
                MsgBox("Prix invalide")
                Exit Sub
            End If
        Else
            Text4.Text = "0"
        End If
        ' The coefficient bounds are checked only when Check5 is ticked. And binds tighter than
        ' Or, so the test reads (Text7 non-empty and non-numeric) or (Text8 non-empty and
        ' non-numeric). Empty bounds are accepted and later stored as Null.
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Text7.Text = MontantPoint2Virgule(Text7.Text)
            Text8.Text = MontantPoint2Virgule(Text8.Text)
            If Text7.Text <> "" And Not IsNumeric(Text7.Text) Or Text8.Text <> "" And Not IsNumeric(Text8.Text) Then
                MsgBox("Coefficient invalide")
                Exit Sub
            End If
        End If

        If Text5.Text <> "" Then
            Text5.Text = MontantPoint2Virgule(Text5.Text)
            If Not IsNumeric(Text5.Text) Then
                MsgBox("Prix invalide")
                Exit Sub
            End If
        Else
            Text5.Text = "0"
        End If
        ' Text6 becomes debutvalid of a new price row and, one day earlier, finvalid of the row it
        ' replaces.
        If Not IsDate(Text6.Text) Then
            MsgBox("Date de debut invalide")
            Exit Sub
        End If
        ' The first dot is turned into a comma only when the fully replaced string is numeric. For
        ' example, "65.5" has its dot at position 3, giving Left 2 = "65" and Right 4-3 = "5", so
        ' the result is "65,5".
        If Text9.Text <> "" Then
            If InStr(1, Text9.Text, ".", CompareMethod.Text) Then
                If IsNumeric(Replace(Text9.Text, ".", ",", , , CompareMethod.Text)) Then
                    Text9.Text = VB.Left(Text9.Text, InStr(1, Text9.Text, ".", CompareMethod.Text) - 1) & "," & VB.Right(Text9.Text, Len(Text9.Text) - InStr(1, Text9.Text, ".", CompareMethod.Text))
                Else
                End If
            End If
        End If

        ' An empty rate also fails this check, so Text9 and Text10 are required even though they
        ' are only stored when Check20 is unticked.
        If Not IsNumeric(Text9.Text) Then
            MsgBox("Taux de remboursement invalide")
            Exit Sub
        End If
        If Text10.Text <> "" Then
            If InStr(1, Text10.Text, ".", CompareMethod.Text) Then
                If IsNumeric(Replace(Text10.Text, ".", ",", , , CompareMethod.Text)) Then
                    Text10.Text = VB.Left(Text10.Text, InStr(1, Text10.Text, ".", CompareMethod.Text) - 1) & "," & VB.Right(Text10.Text, Len(Text10.Text) - InStr(1, Text10.Text, ".", CompareMethod.Text))
                Else
                End If
            End If
        End If

        If Not IsNumeric(Text10.Text) Then
            MsgBox("Taux de remboursement CRPCEN invalide")
            Exit Sub
        End If

        ' Only an open-ended tariff row that has already started may be replaced: one ending on or
        ' after 31/12/2099 and starting no later than now. Rows added below end on 31/12/3999, so
        ' they pass this test next time. CDate parses the literal with the current culture, which
        ' assumes day/month order.
        If Not (rsts.EOF And rsts.BOF) Then
            If rsts.Fields("finvalid").Value < CDate("31/12/2099") Or rsts.Fields("debutvalid").Value > Now Then
                MsgBox("Tarif SS existant pour cet acte. Mise à jour impossible")
                Exit Sub
            End If
        End If
        ' Text11 and Text12 feed ageminm and agemina, and Text13 and Text14 feed agemaxm and
        ' agemaxa. Each may be left empty.
        If Text11.Text <> "" Then
            If Not IsNumeric(Text11.Text) Then
                MsgBox("Age minimum invalide")
                Exit Sub
            End If
        End If
        If Text12.Text <> "" Then
            If Not IsNumeric(Text12.Text) Then
                MsgBox("Age minimum invalide")
                Exit Sub
            End If
        End If
        If Text13.Text <> "" Then
            If Not IsNumeric(Text13.Text) Then
                MsgBox("Age maximum invalide")
                Exit Sub
            End If
        End If
        If Text14.Text <> "" Then
            If Not IsNumeric(Text14.Text) Then
                MsgBox("Age maximum invalide")
                Exit Sub
            End If
        End If
        ' maj historique des prix et du S1.prixprest d'une prestation
        sqlstr = "select max(numero) as maxnum from prixprest" & posteuro
        ' The highest numero in the prixprest table suffixed by posteuro is read before any write.
        ' num + 1 then becomes the numero of whichever new price row is added below.
        rsnum = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Dim num As Integer = rsnum.Fields("maxnum").Value
        rsnum.Close()
        rsnum = Nothing

        If Not (rsts.EOF And rsts.BOF) Then
            ' When the current row started today, its prices are overwritten with no history kept.
            ' Otherwise the current row is closed and a new period is appended.
            If rsts.Fields("debutvalid").Value = VB6.Format(Now, "dd/mm/yyyy") Then  ' l'acte est créé aujourd'hui, on ne garde pas d'historique
                rsts.Edit()
                rsts.Fields("prixconv").Value = CDbl(Text3.Text)
                rsts.Fields("majornuit").Value = CDbl(Text5.Text)
                rsts.Fields("majordjf").Value = CDbl(Text4.Text)
                rsts.Update()
            Else   ' l'acte existe déjà, date début d'application non aujourdhui, on maj
                rsts.Edit()
                ' The old period ends the day before the new start, so periods do not overlap. For
                ' example, a start of 15/03/2024 closes the old row on 14/03/2024.
                rsts.Fields("finvalid").Value = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -1, CDate(Text6.Text))
                rsts.Update()   'mise à jour Prixprest d'une prestation
                rsts.AddNew()
                rsts.Fields("numero").Value = num + 1
                ' The current situcps entry supplies the values for specia (field 13), zonetarif
                ' (14) and convention (12). The same fields are used when the act has no tariff
                ' row yet.
                rsts.Fields("specia").Value = situcps(situec).Fields(13)
                rsts.Fields("Prestation").Value = Trim(Text1.Text)
                rsts.Fields("zonetarif").Value = situcps(situec).Fields(14)
                rsts.Fields("prixconv").Value = CDbl(Text3.Text)
                rsts.Fields("prixauto").Value = 0

                rsts.Fields("convention").Value = situcps(situec).Fields(12)

                rsts.Fields("majornuit").Value = CDbl(Text5.Text)
                rsts.Fields("majordjf").Value = CDbl(Text4.Text)
                rsts.Fields("debutvalid").Value = Text6.Text
                rsts.Fields("finvalid").Value = CDate("31/12/3999")
                rsts.Update()
            End If
        Else   ' sinon on créé l'acte
            ' With no tariff row for the act, a single open-ended period is created starting at
            ' Text6.
            rsts.AddNew()
            rsts.Fields("numero").Value = num + 1
            rsts.Fields("specia").Value = situcps(situec).Fields(13)
            rsts.Fields("Prestation").Value = Trim(Text1.Text)
            rsts.Fields("zonetarif").Value = situcps(situec).Fields(14)
            rsts.Fields("prixconv").Value = CDbl(Text3.Text)
            rsts.Fields("prixauto").Value = 0

            rsts.Fields("convention").Value = situcps(situec).Fields(12)

            rsts.Fields("majornuit").Value = CDbl(Text5.Text)
            rsts.Fields("majordjf").Value = CDbl(Text4.Text)
            rsts.Fields("debutvalid").Value = Text6.Text
            rsts.Fields("finvalid").Value = CDate("31/12/3999")
            rsts.Update()
        End If
        ' An existing rspe row gets only its price updated. A new row uses the typed code for
        ' acte_saisi, acte and acte_equiv. Its specialite is Val of field 13 formatted "#0", so
        ' "05" becomes "5".
        If Not (rspe.EOF And rspe.BOF) Then
            rspe.Edit()
            rspe.Fields("prix_acte").Value = CDbl(Text3.Text)
            rspe.Update()
        Else
            rspe.AddNew()
            rspe.Fields("specialite").Value = VB6.Format(Val(situcps(situec).Fields(13)), "#0")
            rspe.Fields("acte_saisi").Value = Trim(Text1.Text)
            rspe.Fields("acte").Value = Trim(Text1.Text)
            rspe.Fields("acte_equiv").Value = Trim(Text1.Text)
            rspe.Fields("prix_acte").Value = CDbl(Text3.Text)
            rspe.Fields("coef_autorise").Value = True
            rspe.Fields("ancien_prix_acte").Value = DBNull.Value
            rspe.Update()
        End If

        ' Editing keeps the stored code and rewrites the description fields. The option buttons
        ' map to Type A, S or D, and K when none of Option3–5 is checked.
        If Not (rspr.EOF And rspr.BOF) Then
            rspr.Edit()
            rspr.Fields("libelle").Value = Trim(Text2.Text)
            If Check22.CheckState = System.Windows.Forms.CheckState.Checked Then
                rspr.Fields("nonsoumisemtm").Value = True
            Else
                rspr.Fields("nonsoumisemtm").Value = False
            End If
            If Option3.Checked Then
                rspr.Fields("Type").Value = "A"
            ElseIf Option4.Checked Then
                rspr.Fields("Type").Value = "S"
            ElseIf Option5.Checked Then
                rspr.Fields("Type").Value = "D"
            Else
                rspr.Fields("Type").Value = "K"
            End If
            ' modif fevrier 2005
            rspr.Fields("codageaffine").Value = truesiun(Check28.CheckState)

            rspr.Fields("typenomenclature").Value = Trim(UCase(Combonomenc.Text))
            rspr.Fields("groupefonctgeneral").Value = Trim(UCase(Combogfg.Text))
            rspr.Fields("groupefonctdetail").Value = Trim(UCase(Combogfd.Text))

            ' On edit, forcage is set to "C" only when modifie is set and forcage is currently
            ' empty or Null; a value already present is kept. New rows get "A" instead.
            If modifie Then
                If videsinull(rspr.Fields("forcage")) = "" Then
                    rspr.Fields("forcage").Value = "C"
                End If
            End If
            rspr.Update()
        Else
            rspr.AddNew()
            rspr.Fields("code").Value = Trim(Text1.Text)
            rspr.Fields("libelle").Value = Trim(Text2.Text)
            If Option3.Checked Then
                rspr.Fields("Type").Value = "A"
            ElseIf Option4.Checked Then
                rspr.Fields("Type").Value = "S"
            ElseIf Option5.Checked Then
                rspr.Fields("Type").Value = "D"
            Else
                rspr.Fields("Type").Value = "K"
            End If
            rspr.Fields("forcage").Value = "A"
            ' modif fevrier 2005
            rspr.Fields("codageaffine").Value = truesiun(Check28.CheckState)

            rspr.Fields("typenomenclature").Value = Trim(UCase(Combonomenc.Text))
            rspr.Fields("groupefonctgeneral").Value = Trim(UCase(Combogfg.Text))
            rspr.Fields("groupefonctdetail").Value = Trim(UCase(Combogfd.Text))
            rspr.Update()
        End If

        ' rspd is upserted: either Edit or AddNew positions the buffer, then the same assignments
        ' fill it for both cases. Check boxes are stored as "O"/"N".
        If Not (rspd.EOF And rspd.BOF) Then
            rspd.Edit()
        Else
            rspd.AddNew()
        End If
        rspd.Fields("codeprestation").Value = Trim(Text1.Text)
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("inddepl").Value = "O"
        Else
            rspd.Fields("inddepl").Value = "N"
        End If
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("actnatass").Value = "O"
        Else
            rspd.Fields("actnatass").Value = "N"
        End If
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("actnatasm").Value = "O"
        Else
            rspd.Fields("actnatasm").Value = "N"
        End If
        If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("actnatasat").Value = "O"
        Else
            rspd.Fields("actnatasat").Value = "N"
        End If
        If Check6.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("majnuit").Value = "O"
        Else
            rspd.Fields("majnuit").Value = "N"
        End If

        ' The coefficient bounds are stored as the entered text when numeric, or as Null when
        ' empty. With Check5 unticked, both bounds are cleared.
        If Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("coefficient").Value = "O"
            If IsNumeric(Text7.Text) Then
                rspd.Fields("coefmin").Value = Text7.Text
            Else
                rspd.Fields("coefmin").Value = DBNull.Value
            End If
            If IsNumeric(Text8.Text) Then
                rspd.Fields("coefmax").Value = Text8.Text
            Else
                rspd.Fields("coefmax").Value = DBNull.Value
            End If
        Else
            rspd.Fields("coefficient").Value = "N"
            rspd.Fields("coefmin").Value = DBNull.Value
            rspd.Fields("coefmax").Value = DBNull.Value
        End If

        If Option1.Checked Then
            rspd.Fields("prescription").Value = "O"
        Else
            rspd.Fields("prescription").Value = "N"
        End If
        ' With Check20 ticked, all four rates are 100. Otherwise RGA and CRPCEN come from the
        ' form, while AMPIN3 is 70 when typps is "R" and 60 in any other case, and AMPI is 50
        ' either way.
        If Check20.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("trtheorRGA").Value = 100
            rspd.Fields("TRtheorAMPIN3").Value = 100
            rspd.Fields("TRtheorAMPI").Value = 100
            rspd.Fields("trtheorCRPCEN").Value = 100
        Else
            rspd.Fields("trtheorRGA").Value = CDbl(Text9.Text)
            rspd.Fields("trtheorCRPCEN").Value = CDbl(Text10.Text)
            If typps = "R" Then
                rspd.Fields("TRtheorAMPIN3").Value = 70
                rspd.Fields("TRtheorAMPI").Value = 50
            Else
                rspd.Fields("TRtheorAMPIN3").Value = 60
                rspd.Fields("TRtheorAMPI").Value = 50
            End If
        End If

        ' modif T securite defense
        If Check27.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("SDSMG").Value = True
        Else
            rspd.Fields("SDSMG").Value = False
        End If
        'modif auto smg 02/02/2006 (tarif réduit)
        If Checksmg.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspd.Fields("actnatassmg").Value = True
        Else
            rspd.Fields("actnatassmg").Value = False
        End If

        rspd.Update()

        ' rspq is upserted in the same way as rspd, with each check box stored as a Boolean.
        If Not (rspq.EOF And rspq.BOF) Then
            rspq.Edit()
        Else
            rspq.AddNew()
        End If
        rspq.Fields("codeprestation").Value = Trim(Text1.Text)

        If Check7.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("conjointdivorce").Value = True
        Else
            rspq.Fields("conjointdivorce").Value = False
        End If

        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("conjoint").Value = True
        Else
            rspq.Fields("conjoint").Value = False
        End If
        If Check9.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("concubin").Value = True
        Else
            rspq.Fields("concubin").Value = False
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("collateral").Value = True
        Else
            rspq.Fields("collateral").Value = False
        End If
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("assure").Value = True
        Else
            rspq.Fields("assure").Value = False
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("conjointsepare").Value = True
        Else
            rspq.Fields("conjointsepare").Value = False
        End If
        If Check13.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("nonremb").Value = True
        Else
            rspq.Fields("nonremb").Value = False
        End If
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("entente").Value = True
        Else
            rspq.Fields("entente").Value = False
        End If
        If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("exigence").Value = True
        Else
            rspq.Fields("exigence").Value = False
        End If
        If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("deplanp").Value = True
        Else
            rspq.Fields("deplanp").Value = False

        End If

        If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("conjointveuf").Value = True
        Else
            rspq.Fields("conjointveuf").Value = False
        End If
        If Check18.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("enfant").Value = True
        Else
            rspq.Fields("enfant").Value = False
        End If
        If Check19.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("autreayantdroit").Value = True
        Else
            rspq.Fields("autreayantdroit").Value = False
        End If
        If Check23.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("da").Value = True
        Else
            rspq.Fields("da").Value = False
        End If
        If Check24.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("dm").Value = True
        Else
            rspq.Fields("dm").Value = False
        End If
        If Check25.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("daed").Value = True
        Else
            rspq.Fields("daed").Value = False
        End If
        If Check26.CheckState = System.Windows.Forms.CheckState.Checked Then
            rspq.Fields("dmde").Value = True
        Else
            rspq.Fields("dmde").Value = False
        End If
        ' Val turns the validated text into a number, for example "16" into 16. An empty box
        ' stores Null so that no age limit applies.
        If Text11.Text <> "" Then
            rspq.Fields("ageminm").Value = Val(Text11.Text)
        Else
            rspq.Fields("ageminm").Value = DBNull.Value
        End If
        If Text12.Text <> "" Then
            rspq.Fields("agemina").Value = Val(Text12.Text)
        Else
            rspq.Fields("agemina").Value = DBNull.Value
        End If
        If Text13.Text <> "" Then
            rspq.Fields("agemaxm").Value = Val(Text13.Text)
        Else
            rspq.Fields("agemaxm").Value = DBNull.Value
        End If
        If Text14.Text <> "" Then
            rspq.Fields("agemaxa").Value = Val(Text14.Text)
        Else
            rspq.Fields("agemaxa").Value = DBNull.Value
        End If
        rspq.Update()
        ' The requery lets SPrest.SP_Rs see the rows just written by this handler.
        SPrest.SP_Rs.Requery()

        ' Partie CCAM et EXO PS 2010
        ' l'acte n'existe pas dans T153 sans ccam

        sqlstr = "select * from T153 where prestation='" & Replace(Text1.Text, "'", "''") & "' and (acteccam='' or acteccam is null) and (justifexo='' or justifexo is null) and (natureassu='' or natureassu is null)"
        ' The first query finds the act's T153 row that has empty or Null acteccam, justifexo and
        ' natureassu. Single quotes in the code are doubled so the literal stays valid. The
        ' branches below make that row's existence follow CheckEXCLUPS.
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
            ' Ticked with no plain row: a bare row holding only the prestation is added, but only
            ' when the act has no T153 row of any kind.
            If CheckEXCLUPS.Checked = False Then
            Else
                rs.Close()
                rs = Nothing

                sqlstr = "select * from T153 where prestation='" & Replace(Text1.Text, "'", "''") & "'"
                rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If rs.EOF And rs.BOF Then
                    rs.Close()
                    rs = Nothing

                    sqlstr = "select * from T153 where prestation='" & Replace(Text1.Text, "'", "''") & "'"
                    ' A snapshot is read-only, so the same query is reopened as a dynaset to allow
                    ' AddNew.
                    rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    rs.AddNew()
                    rs.Fields("prestation").Value = Text1.Text
                    rs.Update()
                Else
                End If
            End If
        Else
            If CheckEXCLUPS.Checked = False Then
                rs.Close()
                rs = Nothing
                ' sqlstr still holds the first query here, so the dynaset lands on the plain row.
                ' Delete removes only that current record.
                rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                rs.Delete()
            Else
            End If
        End If
        ' Every branch leaves rs assigned to an open recordset, so this single close covers all
        ' paths.
        rs.Close()
        rs = Nothing

        ' Each flag that is set writes "1" to its parameter through EcrireParametre; flags that
        ' are not set leave their parameter unchanged.
        If modifien Then EcrireParametre(bdd, "FORCAGEN", "1")
        If modifiet Then EcrireParametre(bdd, "FORCAGET", "1")
        If modifiez Then EcrireParametre(bdd, "FORCAGEZ", "1")
        ' The shared recordsets are closed only after every write has succeeded. They are released
        ' here, not kept for reuse, because the form closes next.
        rspq.Close()
        rspq = Nothing
        rspd.Close()
        rspd = Nothing
        rspr.Close()
        rspr = Nothing
        rspe.Close()
        rspe = Nothing
        rsts.Close()
        rsts = Nothing

        ' dbRefreshCache makes DAO refresh its read cache, so later reads in this session see the
        ' rows just written.
        DAODBEngine_definst.Idle(DAO.IdleEnum.dbRefreshCache)
        Me.Close()
    End Sub

End Class
