' Refreshes per-specialty biology act prices from the national biology table. It reads the base
' price of act B, then walks tnb in code order and, for the current specialty, inserts or reprices
' the matching saisie_actes row. The national database handle base_tnbio is opened on first use
' and reused afterwards.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mbiolog
    Public Sub miseAJourTarifsTableNationaleDeBiologie()
        Dim sql As String
        Dim resBio As DAO.Recordset
        Dim resnab As DAO.Recordset
        Dim rb As DAO.Recordset
        Dim tafb As Double

        sql = "select acte_saisi, prix_acte from saisie_actes" & posteuro & " where acte_saisi='B'"
        resBio = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' Without a base B price no act can be priced, so the routine stops before opening the
        ' national table.
        If resBio.EOF And resBio.BOF Then
            MsgBox("On ne connait pas le tarif de base de la prestation B")
            resBio.Close()
            Exit Sub
        End If
        tafb = resBio.Fields("prix_acte").Value
        resBio.Close()


        sql = "select * from tnb order by code"
        Cursor.Current = Cursors.WaitCursor
        If base_tnbio Is Nothing Then base_tnbio = UpgradeSupport.DAODBEngine_definst.OpenDatabase(basetnb)
        resnab = base_tnbio.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If resnab.EOF And resnab.BOF Then
            Cursor.Current = Cursors.Default
            MsgBox("La table nationale de biologie est vide ... faire d'abord une mise à jour")
            resnab.Close()
            Exit Sub
        End If

        Do Until resnab.EOF


            ' The act code is B plus the national code padded to four digits, so code 12 gives
            ' B0012; the specialty is field 13 of the current situcps record, formatted without
            ' leading zeros.
            sql = "select * from saisie_actes" & posteuro & " where specialite='" & VB6.Format(Val(situcps(situec).Fields(13)), "##0") & "' and acte_saisi='B" & VB6.Format(resnab.Fields("code").Value, "0000") & "'"
            rb = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)

            If rb.EOF And rb.EOF Then
                rb.AddNew()

                rb.Fields("specialite").Value = VB6.Format(Val(situcps(situec).Fields(13)), "##0")
                rb.Fields("acte_saisi").Value = "B" & VB6.Format(resnab.Fields("code").Value, "0000")
                ' The price is the base price times the coefficient: a base of 0.27 with
                ' coefficient 30 gives 8.1.
                rb.Fields("prix_acte").Value = tafb * resnab.Fields("coefficientb").Value
                rb.Fields("acte").Value = "B"
                rb.Fields("acte_equiv").Value = "B"
                rb.Fields("coef_autorise").Value = True
                rb.Update()
            Else
                ' An existing row is written only when its price differs, and its other columns
                ' are left as they are.
                If rb.Fields("prix_acte").Value <> tafb * resnab.Fields("coefficientb").Value Then
                    rb.Edit()
                    rb.Fields("prix_acte").Value = tafb * resnab.Fields("coefficientb").Value
                    rb.Update()
                End If
            End If
            rb.Close()
            resnab.MoveNext()
        Loop
        resnab.Close()
        Cursor.Current = Cursors.Default
    End Sub
End Module
