' Maintains the jourferies table of holiday dates through DAO, using the shared bdd database and
' the module-level sqlstr. genererJoursFeries rebuilds the whole table for a range of years,
' supprimerJourFerie removes one row by ident, and ajouterJourFerie inserts one date unless it is
' already stored. Every write runs inside a DAODBEngine_definst transaction.
Imports TransCAM_Library
Imports Fisigrille.FisUti
Imports Microsoft.VisualBasic.Compatibility


Module mJoursFeries
    Public Sub genererJoursFeries()
        
        Dim oTRs As DAO.Recordset
        Dim iLoop As Short, iLoop2 As Short
        Dim dDateDePaques As String
        
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        sqlstr = "select * from jourferies"
        oTRs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' The transaction covers both the delete pass and every insert, so a failure partway
        ' through leaves the old table intact through the rollback in Catch.
        DAODBEngine_definst.BeginTrans()
        Try
        ' An empty table skips the delete loop.
        If Not (oTRs.EOF And oTRs.BOF) Then
            Do While Not oTRs.EOF
                oTRs.Delete()
                oTRs.MoveNext()
            Loop
        End If
        iLoop2 = Year(Now)
        ' The range covers the previous year through twenty years ahead, 22 years in all. For
        ' example, in 2024 it runs from 2023 to 2044.
        For iLoop = (iLoop2 - 1) To (iLoop2 + 20)
            oTRs.AddNew()
            ' The literals are day/month/year text, so CDate reads them under the current
            ' culture's date order. Eight fixed dates are added per year.
            oTRs.Fields("dateferie").Value = CDate("01/01/" & Trim(Str(iLoop)))
            oTRs.Update(1, False)
            oTRs.AddNew()
            oTRs.Fields("dateferie").Value = CDate("01/05/" & Trim(Str(iLoop)))
            oTRs.Update(1, False)
            oTRs.AddNew()
            oTRs.Fields("dateferie").Value = CDate("08/05/" & Trim(Str(iLoop)))
            oTRs.Update(1, False)
            oTRs.AddNew()
            oTRs.Fields("dateferie").Value = CDate("14/07/" & Trim(Str(iLoop)))
            oTRs.Update(1, False)
            oTRs.AddNew()
            oTRs.Fields("dateferie").Value = CDate("15/08/" & Trim(Str(iLoop)))
            oTRs.Update(1, False)
            oTRs.AddNew()
            oTRs.Fields("dateferie").Value = CDate("01/11/" & Trim(Str(iLoop)))
            oTRs.Update(1, False)
            oTRs.AddNew()
            oTRs.Fields("dateferie").Value = CDate("11/11/" & Trim(Str(iLoop)))
            oTRs.Update(1, False)
            oTRs.AddNew()
            oTRs.Fields("dateferie").Value = CDate("25/12/" & Trim(Str(iLoop)))
            oTRs.Update(1, False)
            'Gestion de la date la plus difficile
            oTRs.AddNew()
            dDateDePaques = "01/01/" & Trim(Str(iLoop))
            ' After the call, dDateDePaques is read as the base date. Its 1 January seed only
            ' supplies the year.
            fisuti32_DateDePaques(dDateDePaques)
            oTRs.Fields("dateferie").Value = DateAdd(DateInterval.Day, 1, CDate(dDateDePaques))
            oTRs.Update(1, False)
            ' The +39 day date is skipped when it falls on 1 May or 8 May, because a row for that
            ' date was already added above. This avoids a duplicate. For example, a base of 23/03
            ' gives 01/05.
            If DateAdd(DateInterval.Day, 39, CDate(dDateDePaques)) <> CDate("01/05/" & Trim(Str(iLoop))) And DateAdd(DateInterval.Day, 39, CDate(dDateDePaques)) <> CDate("08/05/" & Trim(Str(iLoop))) Then
                oTRs.AddNew()
                oTRs.Fields("dateferie").Value = DateAdd(DateInterval.Day, 39, CDate(dDateDePaques))
                oTRs.Update(1, False)
            End If
            ' The same duplicate guard applies to the +50 day date.
            If DateAdd(DateInterval.Day, 50, CDate(dDateDePaques)) <> CDate("01/05/" & Trim(Str(iLoop))) And DateAdd(DateInterval.Day, 50, CDate(dDateDePaques)) <> CDate("08/05/" & Trim(Str(iLoop))) Then
                oTRs.AddNew()
                oTRs.Fields("dateferie").Value = DateAdd(DateInterval.Day, 50, CDate(dDateDePaques))
                oTRs.Update(1, False)
            End If
        Next
        DAODBEngine_definst.CommitTrans(0)
        Catch
            ' The rollback undoes the deletes as well, and the error is rethrown to the caller.
            DAODBEngine_definst.Rollback()
            Throw
        Finally
            oTRs.Close()
        End Try

    End Sub
    Public Function supprimerJourFerie(ByVal identifant As String) As Boolean
        Dim oTRs As DAO.Recordset
        Dim oQdf As DAO.QueryDef
        ' The ident is passed as a Long parameter, so the string argument is converted by DAO.
        sqlstr = "PARAMETERS pIdent Long; select * from jourferies where ident=pIdent"
        oQdf = bdd.CreateQueryDef("", sqlstr)
        oQdf.Parameters("pIdent").Value = identifant
        oTRs = oQdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Only the first matching row is deleted. The function returns False when no row has that
        ' ident.
        If Not (oTRs.EOF And oTRs.BOF) Then
            DAODBEngine_definst.BeginTrans()
            oTRs.Delete()
            DAODBEngine_definst.CommitTrans(0)
            supprimerJourFerie = True
        Else
            supprimerJourFerie = False
        End If
        oTRs.Close()
        oQdf.Close()
    End Function
    Public Sub ajouterJourFerie(ByVal dateJour As Date)
        Dim oTRs As DAO.Recordset
        ' Jet date literals between # are read month-first, hence the mm/dd/yyyy format.
        Dim rqt As String = "select * from jourferies where dateferie=#" & VB6.Format(dateJour, "mm/dd/yyyy") & "#"
        oTRs = bdd.OpenRecordset(rqt, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' The insert happens only when no row has this date. Otherwise the user is warned and
        ' nothing changes.
        If oTRs.EOF And oTRs.BOF Then
            DAODBEngine_definst.BeginTrans()
            oTRs.AddNew()
            oTRs.Fields("dateferie").Value = dateJour
            oTRs.Update(1, False)
            DAODBEngine_definst.CommitTrans(0)
        Else
            MsgBox("La date à ajouter existe déjà")
        End If
        oTRs.Close()
    End Sub
End Module
