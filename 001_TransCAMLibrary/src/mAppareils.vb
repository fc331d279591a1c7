''' <summary>
''' Reads, checks, adds, updates and deletes rows of the appareils table through the shared DAO
''' database bdd, building each query in the shared sqlstr. getListeAppareils must run first: it
''' fills the shared listeIdentifiantsAppareils with the ident of each listed row, in the same order
''' as the labels it returns. A position picked in that label list is therefore the index that
''' getAppareil, majappareil and supprimerAppareil expect. Each recordset opened here is closed
''' before its method returns.
''' </summary>
Module mAppareils
    ' fournit la liste de tous les appareils existant
    ' de plus elle retourne le libelle de l'apparel courant dans le menu fse
    Public Function getListeAppareils(ByRef libelleAppareilCourant As String) As List(Of String)
        Dim RESI As DAO.Recordset
        libelleAppareilCourant = ""
        Dim listeAppareils As New List(Of String)
        ' The list is cleared before refilling so its positions match the new label list; on an
        ' empty table both come back empty.
        listeIdentifiantsAppareils.Clear()

        sqlstr = "select * from appareils order by libelle"
        RESI = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If RESI.EOF And RESI.BOF Then
            RESI.Close()
            RESI = Nothing
            Return listeAppareils
        End If
        RESI.MoveFirst()
        Do While Not RESI.EOF
            ' Rows with a blank or null label are skipped for both lists, so the two lists stay
            ' the same length.
            If videsinull(RESI.Fields("libelle")) <> "" Then
                listeAppareils.Add(CStr(RESI.Fields("libelle").Value))
                listeIdentifiantsAppareils.Add(CShort(RESI.Fields("ident").Value))
                ' If no row matches the device of the current entry saisiefse(indc), the label
                ' passed back stays empty.
                If RESI.Fields("ident").Value = saisiefse(indc).appasaisi Then
                    libelleAppareilCourant = CStr(RESI.Fields("libelle").Value)
                End If
            End If
            RESI.MoveNext()
        Loop
        RESI.Close()
        RESI = Nothing
        Return listeAppareils
    End Function

    'pour avoir le enregistrement courant
    Public Function getAppareil(ByVal index As Integer) As tAppareil
        Dim RESI As DAO.Recordset

        ' index must be a valid position from the last getListeAppareils call, or the list access
        ' fails.
        sqlstr = "select * from appareils where ident=" & Trim(CStr(listeIdentifiantsAppareils(index))) & ""
        RESI = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If RESI.EOF And RESI.BOF Then
            RESI.Close()
            RESI = Nothing
            ' Nothing is returned when the row no longer exists, so callers must check for it.
            Return Nothing
        End If
        RESI.MoveFirst()
        Dim res As New tAppareil
        res.libelle = CStr(RESI.Fields("libelle").Value)
        res.discipline = videsinull(RESI.Fields("discipline"))
        res.modeTraitement = videsinull(RESI.Fields("modetraitement"))
        res.identification = videsinull(RESI.Fields("identification"))
        res.dateInstallation = videsinull(RESI.Fields("Dateinstallation"))
        res.puissance = videsinull(RESI.Fields("Puissance"))
        res.zoneImplantation = videsinull(RESI.Fields("zoneimplantation"))
        res.numeroOrdre = CStr(zerosinull(RESI.Fields("numeroordre")))
        RESI.Close()
        RESI = Nothing

        Return res
    End Function

    Public Function appareilExiste(ByVal libelle As String) As Boolean
        Dim RESI

        ' The label is upper-cased and each single quote doubled, so O'x is looked up as 'O''X'.
        sqlstr = "select * from appareils where libelle='" & Replace(UCase(libelle), "'", "''") & "'"
        RESI = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If RESI.EOF And RESI.BOF Then
            RESI.Close()
            RESI = Nothing
            Return False
        Else
            RESI.Close()
            RESI = Nothing
            Return True
        End If

    End Function

    ' pour mettre a jour les appareils
    Public Sub majappareil(ByVal index As Integer, ByVal parametresAppareil As tAppareil)
        Dim RESI

        ' A negative index adds a new row; mode 2 is dbOpenDynaset, which allows AddNew and Edit.
        If index < 0 Then
            sqlstr = "select * from appareils"
            RESI = bdd.OpenRecordset(sqlstr, 2)
            RESI.AddNew()
        Else
            sqlstr = "select * from appareils where ident=" & Trim(CStr(listeIdentifiantsAppareils(index))) & ""
            RESI = bdd.OpenRecordset(sqlstr, 2)
            If RESI.EOF And RESI.BOF Then
                RESI.close()
                RESI = Nothing
                ' If the row has been deleted since the list was built, nothing is written.
                Exit Sub
            Else
                RESI.MoveFirst()
                RESI.Edit()
            End If
        End If

        RESI.fields("libelle").value = ucasejc(parametresAppareil.libelle)
        RESI.fields("discipline").value = parametresAppareil.discipline
        RESI.fields("modetraitement").value = parametresAppareil.modeTraitement
        RESI.fields("identification").value = ucasejc(parametresAppareil.identification)
        ' Text that is not a date, such as an empty string, is stored as null.
        If IsDate(parametresAppareil.dateInstallation) Then
            RESI.fields("Dateinstallation").value = CDate(parametresAppareil.dateInstallation)
        Else
            RESI.fields("Dateinstallation").value = System.DBNull.Value
        End If
        RESI.fields("Puissance").value = parametresAppareil.puissance
        RESI.fields("zoneimplantation").value = parametresAppareil.zoneImplantation
        ' Val keeps only the leading number: "12b" gives 12 and "" gives 0.
        RESI.fields("numeroordre").value = Val(parametresAppareil.numeroOrdre)

        RESI.Update()
        RESI.close()
        RESI = Nothing
    End Sub
    ' pour supprimer un appareil
    Public Sub supprimerAppareil(ByVal index As Integer)
        ' The deleted ident stays in listeIdentifiantsAppareils until getListeAppareils runs
        ' again, so positions still refer to the list as it was before the delete.
        sqlstr = "delete from appareils where ident=" & Trim(CStr(listeIdentifiantsAppareils(index))) & ""
        bdd.execute(sqlstr)
    End Sub
End Module
