Option Compare Text
Imports Microsoft.VisualBasic.Compatibility
Partial Module gmanuelle

    ''' <summary>
    ''' Saves the practitioner form into the praticien table. When pratinouveau is set it inserts a
    ''' new row; otherwise it edits the row whose IdPS is stored as ItemData of the selected List1
    ''' entry. It then writes the overseas-tariff and deactivation options to the tcecini INI file.
    ''' It also sets the flags medecinreferent and medecinavecdepassementpourCMU and the globals
    ''' optioncoordination, datepreminstall and dateinstallsm, so other code sees the new values at
    ''' once. The CDate calls below assume the dates passed the IsDate checks of controleprati.
    ''' </summary>
    Sub majprati()
        Dim recpr As DAO.Recordset
        Dim nn As Integer
        If pratinouveau Then
            sqlstr = "select * from praticien"
            recpr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            recpr.AddNew()
        Else
            ' The ItemData comes from chargercomboprati, which stores each practitioner's IdPS,
            ' and this path needs an item selected in List1.
            sqlstr = "select * from praticien where idps=" & Trim(CStr(VB6.GetItemData(frmps.List1, frmps.List1.SelectedIndex))) & ""
            recpr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' If no row has that IdPS, nothing is saved and the sub ends without a message.
            If recpr.EOF And recpr.BOF Then
                recpr.Close()
                recpr = Nothing
                Exit Sub
            End If
            recpr.MoveFirst()
            recpr.Edit()
        End If
        recpr.Fields("nomps").Value = frmps.nomps.Text
        recpr.Fields("prenomps").Value = frmps.prenomps.Text
        recpr.Fields("codecivilite").Value = frmps.codecivilite.Text
        recpr.Fields("noidentfac").Value = frmps.noidentfac.Text
        recpr.Fields("cleidentfac").Value = frmps.cleidentfac.Text
        recpr.Fields("codconventionnel").Value = frmps.codconvention.Text
        recpr.Fields("specialite").Value = frmps.specialite.Text
        recpr.Fields("zonetarifaire").Value = frmps.zonetarifaire.Text
        recpr.Fields("zoneik").Value = frmps.zoneik.Text
        recpr.Fields("agrement1").Value = frmps.agrement1.Text
        recpr.Fields("agrement2").Value = frmps.agrement2.Text
        recpr.Fields("agrement3").Value = frmps.agrement3.Text
        ' The checkbox state is written both to the row and to a module flag, so the saved value
        ' and the in-memory setting agree.
        If frmps.depcmu.CheckState = CheckState.Checked Then
            recpr.Fields("depcmu").Value = True
            medecinavecdepassementpourCMU = True
        Else
            recpr.Fields("depcmu").Value = False
            medecinavecdepassementpourCMU = False
        End If
        If frmps.referent.CheckState = CheckState.Checked Then
            recpr.Fields("referent").Value = True
            medecinreferent = True
        Else
            recpr.Fields("referent").Value = False
            medecinreferent = False
        End If

        ' The password is saved only when the typed name equals field 5 of bloc1cps; otherwise the
        ' stored password is left unchanged.
        If frmps.nomps.Text = bloc1cps.Fields(5) Then
            recpr.Fields("Password").Value = frmps.motpass.Text
        End If

        ' A new row builds its national identifier from the billing number and key. For example,
        ' "12345678" and "9" give noidentnat "123456789" and cleidentnat "9".
        If pratinouveau Then
            recpr.Fields("noidentnat").Value = recpr.Fields("noidentfac").Value & recpr.Fields("cleidentfac").Value
            recpr.Fields("cleidentnat").Value = recpr.Fields("cleidentfac").Value
            recpr.Fields("typcarteps").Value = "0"
            recpr.Fields("typidentnat").Value = "0"
        End If

        ' The column holds "O" or "N", while the global gets "O" or a single space.
        If frmps.Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            recpr.Fields("optioncoordination").Value = "O"
            optioncoordination.Value = "O"
        Else
            recpr.Fields("optioncoordination").Value = "N"
            optioncoordination.Value = " "
        End If

        ' An unticked date box stores the OLE Automation zero date in the column and an empty
        ' string in the global.
        If frmps.Check2.CheckState = CheckState.Checked Then
            recpr.Fields("datepreminstall").Value = CDate(frmps.Text1.Text)
            datepreminstall.Value = frmps.Text1.Text
        Else
            recpr.Fields("datepreminstall").Value = DateTime.FromOADate(0)
            datepreminstall.Value = ""
        End If

        If frmps.Check3.CheckState = CheckState.Checked Then
            recpr.Fields("dateinstallsm").Value = CDate(frmps.Text2.Text)
            dateinstallsm.Value = frmps.Text2.Text
        Else
            recpr.Fields("dateinstallsm").Value = DateTime.FromOADate(0)
            dateinstallsm.Value = ""
        End If

        If Not reinitparcours() Then
        End If

        recpr.Update()
        ' Update leaves current the row that was current before AddNew; the new row is the dynaset's last.
        If pratinouveau Then recpr.MoveLast()

        ' An existing row whose noidentnat is empty gets it filled here, built the same way as for
        ' a new row; typidentnat is not set on this path.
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
        ' All three overseas tariff keys in the general section are reset to "0" first, so at most
        ' one of them ends up as "1" below.
        nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
        val1 = "general"
        sec1 = "tarifguyanereunion"
        def1 = "0"
        nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
        val1 = "general"
        sec1 = "tarifmayotte"
        def1 = "0"
        nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
        ' Overseas tariffs apply only when the second tariff option is ticked and a territory is
        ' chosen. List index 0, 1 and 2 set the Antilles, Guyane/Réunion and Mayotte keys. In
        ' every other case tarifOM is written as "0".
        If frmps.Optiontarif(1).Checked = True And frmps.listom.SelectedIndex > -1 Then
            val1 = "general"
            sec1 = "tarifOM"
            def1 = "1"
            nn = WritePrivateProfileString(val1, sec1, def1, tcecini)
            Select Case frmps.listom.SelectedIndex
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

        ' The deactivation key is the billing number followed by "desactivee", for example
        ' "12345678desactivee". Unticking writes "0" only when the key currently reads 1, so a
        ' practitioner who was never deactivated gets no key.
        If frmps.Checkdesactive.CheckState = CheckState.Checked Then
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
    ''' Refills List1 with one entry per praticien row that has a name. Each entry shows the name
    ''' followed by the billing number and key in parentheses, for example "DUPONT (123456789)".
    ''' IdPS is stored as ItemData for majprati and controleprati. Rows with an empty or Null name
    ''' are skipped, so list positions need not match table order.
    ''' </summary>
    Sub chargercomboprati()
        Dim recpr As DAO.Recordset
        frmps.List1.Items.Clear()
        sqlstr = "select * from praticien"
        recpr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (recpr.EOF And recpr.BOF) Then
            recpr.MoveFirst()
            Do Until (recpr.EOF)
                If videsinull(recpr.Fields("nomps")) <> "" Then
                    frmps.List1.Items.Add(recpr.Fields("nomps").Value & " (" & recpr.Fields("noidentfac").Value & recpr.Fields("cleidentfac").Value & ")")
                    VB6.SetItemData(frmps.List1, frmps.List1.Items.Count - 1, recpr.Fields("IdPS").Value)
                End If
                recpr.MoveNext()
            Loop
        End If
        recpr.Close()
        recpr = Nothing
    End Sub

    ''' <summary>
    ''' Clears the specialite list, then reads the specialites table row by row through a read-only
    ''' snapshot.
    ''' </summary>
    Sub chargercombospecia()
        Dim recpr As DAO.Recordset
        frmps.specialite.Clear()
        sqlstr = "select * from specialites"
        recpr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (recpr.EOF And recpr.BOF) Then
            recpr.MoveFirst()
            Do Until (recpr.EOF)
                If videsinull(recpr.Fields("libelle")) <> "" Then
                End If
                recpr.MoveNext()
            Loop
        End If
        recpr.Close()
        recpr = Nothing
    End Sub

    ''' <summary>
    ''' Asks Windows, through FindExecutable, for the program associated with filesource and returns
    ''' its path. It returns "" when the call gives 32 or less, which the API uses to signal
    ''' failure.
    ''' </summary>
    Function findexename(ByRef filesource As String) As String
        findexename = ""
        Dim Result As Integer, x, Info, programpath, fich As String, c
        Info = Space(255)
        fich = Trim(filesource)
        programpath = ""
        Result = FindExecutable(fich, programpath, Info)
        If Result > 32 Then
            programpath = Trim(Info)
            ' The path is cut at the first Chr(0), and setting c to the length ends the loop after
            ' that match. If no Chr(0) is present, the result stays "".
            For c = 1 To Len(programpath)
                x = Mid(programpath, c, 1)
                If Asc(x) = 0 Or x = "" Then
                    findexename = Left(programpath, c - 1)
                    c = Len(programpath)
                End If
            Next c
        Else
            findexename = ""
        End If
    End Function

    ''' <summary>
    ''' Returns a copy of the same length in which each character is kept only if it is a letter A
    ''' to Z in either case, a digit, é, è, * or ?; any other character becomes "?". Letters keep
    ''' their case, so "O'Neil 2" gives "O?Neil?2". Option Compare Text makes the é and è tests also
    ''' accept É and È.
    ''' </summary>
    Function epuresql(ByVal entree As String) As String
        Dim c
        epuresql = ""
        For c = 1 To Len(entree)
            If (Asc(UCase(Mid(entree, c, 1))) > 64 And Asc(UCase(Mid(entree, c, 1))) < 91) _
              Or (Asc(UCase(Mid(entree, c, 1))) > 47 And Asc(UCase(Mid(entree, c, 1))) < 58) _
              Or Mid(entree, c, 1) = "é" Or Mid(entree, c, 1) = "è" Or Mid(entree, c, 1) = "*" Or Mid(entree, c, 1) = "?" Then
                epuresql = epuresql & Mid(entree, c, 1)
            Else
                epuresql = epuresql & "?"
            End If
        Next c
    End Function

    ''' <summary>
    ''' Validates the practitioner form before majprati saves it, testing the fields in a fixed
    ''' order. The first failing check shows its message and returns False. True is returned only
    ''' when every check passes.
    ''' </summary>
    Function controleprati()
        Dim recprat As DAO.Recordset, cle

        If frmps.nomps.Text = "" Then
            MsgBox("Champ nom du praticien invalide")
            controleprati = False
            Exit Function
        End If
        If frmps.prenomps.Text = "" Then
            MsgBox("Champ prénom du praticien invalide")
            controleprati = False
            Exit Function
        End If
        If frmps.agrement1.Text = "" Then
            MsgBox("Premier champ agrément invalide")
            controleprati = False
            Exit Function
        End If
        ' The first approval code must be numeric with a value of at most 6, so "7" is refused.
        If frmps.agrement1.Text <> "" Then
            If Not (IsNumeric(frmps.agrement1.Text)) Then
                MsgBox("Premier champ agrément invalide")
                controleprati = False
                Exit Function

            End If
            If Val(frmps.agrement1.Text) > 6 Then
                MsgBox("Premier champ agrément invalide")
                controleprati = False
                Exit Function

            End If
        End If
        ' When controlecle returns a negative value for the number plus key, the identifier is
        ' still accepted if the remplacant table has a row whose identremplacant equals it.
        cle = frmps.noidentfac.Text & frmps.cleidentfac.Text
        If controlecle(cle) < 0 Then
            Dim qdremp As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pident Text; select * from remplacant where identremplacant=pident")
            qdremp.Parameters("pident").Value = frmps.noidentfac.Text & frmps.cleidentfac.Text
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

        If Not IsNumeric(frmps.zonetarifaire.Text) Then
            MsgBox("Champ zone tarifaire invalide")
            controleprati = False
            Exit Function
        End If
        If Not IsNumeric(frmps.zoneik.Text) Then
            MsgBox("Champ zone ik invalide")
            controleprati = False
            Exit Function
        End If
        ' The convention code must be exactly one of the texts "0" to "3", so " 1" or "01" is
        ' refused.
        If frmps.codconvention.Text <> "0" And frmps.codconvention.Text <> "1" And frmps.codconvention.Text <> "2" And frmps.codconvention.Text <> "3" Then
            MsgBox("Champ code convention du praticien invalide")
            controleprati = False
            Exit Function
        End If
        If Not IsNumeric(frmps.specialite.Text) Then
            MsgBox("Le code spécialité doit être numérique")
            controleprati = False
            Exit Function
        End If
        ' Specialty codes run from 1 to 80, with 50 excluded by the next test. So "80" passes,
        ' while "50" and "81" fail.
        If Val(frmps.specialite.Text) < 1 Or Val(frmps.specialite.Text) > 80 Then
            MsgBox("Le code spécialité doit être compris entre 1 et 80")
            controleprati = False
            Exit Function
        End If
        If Val(frmps.specialite.Text) = 50 Then
            MsgBox("La spécialité 50 (Pharmacie) est interdite")
            controleprati = False
            Exit Function
        End If

        If Not IsNumeric(frmps.zonetarifaire.Text) Then
            MsgBox("La zone tarifaire doit être numérique")
            controleprati = False
            Exit Function
        End If
        ' Only a new practitioner is checked for duplicates. The check matches the uppercased last
        ' and first names and the billing number without its key.
        If pratinouveau Then
            sqlstr = "PARAMETERS pnom Text, pprenom Text, pident Text; select * from praticien where nomps=pnom and prenomps=pprenom and noidentfac=pident"
            Dim qdprat As DAO.QueryDef = bdd.CreateQueryDef("", sqlstr)
            qdprat.Parameters("pnom").Value = UCase(frmps.nomps.Text)
            qdprat.Parameters("pprenom").Value = UCase(frmps.prenomps.Text)
            qdprat.Parameters("pident").Value = frmps.noidentfac.Text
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
        If frmps.Check2.CheckState = CheckState.Checked Then
            If Not IsDate(frmps.Text1.Text) Then
                MsgBox("Date installation invalide")
                controleprati = False
                Exit Function
            End If
        End If
        If frmps.Check3.CheckState = CheckState.Checked Then
            If Not IsDate(frmps.Text2.Text) Then
                MsgBox("Date installation invalide")
                controleprati = False
                Exit Function
            End If
        End If
        ' A practitioner cannot deactivate the entry whose IdPS equals identtableprat, the same
        ' idps that edit_rtf_direct uses to pick the template copy.
        If frmps.Checkdesactive.CheckState = CheckState.Checked Then
            If frmps.List1.SelectedIndex > -1 AndAlso VB6.GetItemData(frmps.List1, frmps.List1.SelectedIndex) = identtableprat Then
                MsgBox("Vous ne pouvez pas vous désactiver vous-même" & vbCrLf & "Utilisez éventuellement une autre situation d'exercice")
                controleprati = False
                Exit Function
            End If
        End If
        controleprati = True
    End Function

End Module
