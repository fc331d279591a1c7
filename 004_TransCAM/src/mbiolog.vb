' Synchronizes the per-specialty price list with table tnb. It reads the base price of act B from
' saisie_actes plus posteuro, then walks every tnb row and makes sure a matching act code exists
' for the current specialty, priced at the base price times the row's coefficientb. Missing rows
' are inserted, rows with a different price are rewritten, and rows with an equal price are left
' alone. base_tnbio is opened on first need and kept open for later calls.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mbiolog

    '---------------------------------------------------------------------------
    Sub MAJ_TARIFS_PERSO()
        Dim sql, tabl As DAO.Recordset
        Dim prixtb As Double
        Dim tabch(6) As String
        tabch(0) = "select acte_saisi, prix_acte from saisie_actes" & posteuro & " where acte_saisi='B'"

        tabl = bdd.OpenRecordset(tabch(0), DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If tabl.EOF And tabl.BOF Then
            MsgBox("On ne connait pas le tarif de base de la prestation B")
        Else
            ' The base price is taken from the first matching row, and every generated price is a
            ' multiple of it.
            prixtb = tabl.Fields("prix_acte").Value
            tabch(0) = "select * from tnb order by code"
            Cursor.Current = Cursors.WaitCursor
            ' Opened shared and not read-only, unless the program already holds it open.
            If base_tnbio Is Nothing Then base_tnbio = DAODBEngine_definst.OpenDatabase(basetnb, False, False)
            tabl = base_tnbio.OpenRecordset(tabch(0), DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If tabl.EOF And tabl.BOF Then
                Cursor.Current = Cursors.Default
                MsgBox("La table nationale de biologie est vide ... faire d'abord une mise à jour")
            Else
                While Not tabl.EOF
                    ' The act code is B plus the tnb code padded to four digits, so code 12 gives
                    ' B0012. The specialty is field 13 of the current situcps entry, formatted
                    ' without leading zeros.
                    tabch(0) = "select * from saisie_actes" & posteuro & " where specialite='" & VB6.Format(Val(situcps(situec).Fields(13)), "##0") & "' and acte_saisi='B" & VB6.Format(tabl.Fields("code").Value, "0000") & "'"
                    sql = bdd.OpenRecordset(tabch(0), DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If sql.EOF And sql.EOF Then
                        sql.AddNew()
                        sql.Fields("specialite").Value = VB6.Format(Val(situcps(situec).Fields(13)), "##0")
                        sql.Fields("acte_saisi").Value = "B" & VB6.Format(tabl.Fields("code").Value, "0000")
                        ' For example, a base price of 0.27 with coefficientb 100 stores 27.
                        sql.Fields("prix_acte").Value = prixtb * tabl.Fields("coefficientb").Value
                        sql.Fields("acte").Value = "B"
                        sql.Fields("acte_equiv").Value = "B"
                        sql.Fields("coef_autorise").Value = True
                        sql.Update()
                    Else
                        ' The row is rewritten only when the price has changed, so unchanged rows
                        ' are not touched.
                        If sql.Fields("prix_acte").Value <> prixtb * tabl.Fields("coefficientb").Value Then
                            sql.Edit()
                            sql.Fields("prix_acte").Value = prixtb * tabl.Fields("coefficientb").Value
                            sql.Update()
                        End If
                    End If
                    sql.Close()
                    tabl.MoveNext()
                End While
                Cursor.Current = Cursors.Default
            End If
            tabl.Close()
        End If
    End Sub


End Module
