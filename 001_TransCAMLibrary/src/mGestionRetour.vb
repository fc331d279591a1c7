''' <summary>
''' Selects rows of the retourpaiements table and stamps their retourtraite column with a treatment
''' code. The shared path must run in order: selectionRetourPaiement opens rsrsp,
''' setRetourCourantTraite walks and updates it, and fermerRetourPaiement closes it. The other subs
''' each open, update and close their own recordset, keeping only rows whose retourtraite is null,
''' N, D or R.
''' </summary>
Module mGestionRetour
    ''' <summary>
    ''' Shared cursor set by selectionRetourPaiement; it is Nothing before that call and after
    ''' fermerRetourPaiement.
    ''' </summary>
    Dim rsrsp As DAO.Recordset

    Public Sub selectionRetourPaiement(ByVal nofse As String, ByVal noRSP As String, Optional nonTraiteSeulement As Boolean = True)
        sqlstr = "select * from retourpaiements where "
        ' Keeps only rows not yet processed (retourtraite null, N, D or R); with False, rows
        ' already stamped with another code are returned too.
        If nonTraiteSeulement Then sqlstr = sqlstr & "(retourtraite is null or retourtraite='N' or retourtraite='D' or retourtraite='R') and "
        If nofse.Length > 0 Then
            ' CLng raises an exception if nofse is not numeric text such as "12a".
            sqlstr = sqlstr & "fsecreation = " & CLng(nofse)
            ' The "and" is added only when both filters are given, giving for example "fsecreation
            ' = 5 and identrsp = 8".
            If noRSP.Length > 0 Then sqlstr = sqlstr & " and "
        End If
        If noRSP.Length > 0 Then sqlstr = sqlstr & "identrsp = " & CLng(noRSP)
        sqlstr = sqlstr & " order by ident"
        rsrsp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
    End Sub
    ''' <summary>
    ''' permet de spécifier que le retour courant a été traité par le code TCM
    ''' </summary>
    ''' <param name="codetraite">code du traitement à inscrit dans la table à RetourTraite</param>
    ''' <param name="refSeulement"> true, indique que la mise à jour ne se fait que sur les retours de référence (libellé renseigné) autres que le type 03</param>
    Public Sub setRetourCourantTraite(ByVal codetraite As String, Optional refSeulement As Boolean = False)
        ' EOF and BOF both true means the set is empty, and MoveFirst would fail on it.
        If rsrsp.EOF And rsrsp.BOF Then Exit Sub
        ' Rewinds in case the cursor was moved after selection, so every row is visited.
        rsrsp.MoveFirst()
        Do While Not rsrsp.EOF
            ' And binds tighter than Or, so with refSeulement False every row is updated;
            ' otherwise only rows with a non-empty detlibelle and a typeretour other than 03.
            If Not refSeulement Or videsinull(rsrsp.Fields("detlibelle")) <> "" And videsinull(rsrsp.Fields("typeretour")) <> "03" Then
                rsrsp.Edit()
                rsrsp.Fields("retourtraite").Value = codetraite
                rsrsp.Update()
            End If
            rsrsp.MoveNext()
        Loop
    End Sub

    Public Sub fermerRetourPaiement()
        rsrsp.Close()
        rsrsp = Nothing
    End Sub

    Public Sub setRetourTraiteFse(ByVal nofse As Integer, ByVal codetraite As String)
        Dim rs As DAO.Recordset
        rs = bdd.OpenRecordset("select * from retourpaiements where (retourtraite is null or retourtraite='N' or retourtraite='D' or retourtraite='R') and " _
            & "fsecreation = " & nofse & " order by ident", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rs.EOF And rs.BOF) Then
            Do While Not rs.EOF
                rs.Edit()
                rs.Fields("retourtraite").Value = codetraite
                rs.Update()
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Narrows the setRetourTraiteFse update to a single lot through identrsp.
    ''' </summary>
    Public Sub updateretoursunrspunefse(ByVal nofse As Integer, ByVal nolot As Integer, ByVal codetraite As String)
        Dim rs As DAO.Recordset
        rs = bdd.OpenRecordset("select * from retourpaiements where (retourtraite is null or retourtraite='N' or retourtraite='D' or retourtraite='R') and " _
            & "fsecreation = " & nofse & " and identrsp = " & nolot & " order by ident", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rs.EOF And rs.BOF) Then
            Do While Not rs.EOF
                rs.Edit()
                rs.Fields("retourtraite").Value = codetraite
                rs.Update()
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
    End Sub
    ''' <summary>
    ''' Applies the refSeulement filter of setRetourCourantTraite to the unprocessed rows of one
    ''' lot.
    ''' </summary>
    Private Sub updateretourunlotuneref(ByVal norsp As Integer, ByVal codetraite As String)
        Dim rs As DAO.Recordset
        rs = bdd.OpenRecordset("select * from retourpaiements where (retourtraite is null or retourtraite='N' or retourtraite='D' or retourtraite='R') and " _
            & "identrsp = " & norsp & " order by ident", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rs.EOF And rs.BOF) Then
            Do While Not rs.EOF
                If videsinull(rs.Fields("detlibelle")) <> "" And videsinull(rs.Fields("typeretour")) <> "03" Then
                    rs.Edit()
                    rs.Fields("retourtraite").Value = codetraite
                    rs.Update()
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
    End Sub

End Module
