' Writes reference data about services into the database opened as bdd, one table per routine:
' price entries in saisie_actes, base records in prestations, coding rules in prestadiv,
' beneficiary rules in prestaqual, rows of T153 and associations in prestaass. Most routines
' follow one pattern: build a query in the shared module variable sqlstr, open a DAO recordset,
' then either edit the row found or add a new one, and close. Tables named with the posteuro
' suffix select the set of price tables in use. majbase_majCompatibilitePrestation only edits an
' existing prestaqual row, so majbase_majprestaqual must have created it first. With Option
' Compare Text, string tests such as coefficient = "O" ignore case.
Option Compare Text

Partial Module majbaseref


#Region "Prestations"

    
    ''' <summary>
    ''' An existing entry has its price changed, and with justePrix off its act, equivalent and
    ''' coefficient as well. With the advanced options, the entry is also kept out of the list or
    ''' not, and takes the act's complement and spending qualifier; a former price given replaces the
    ''' one kept.
    ''' </summary>
    Sub majbase_majsaisieactes(ByVal acte As String, ByVal sup As Boolean, ByVal acte_saisi As String, ByVal special As Integer, ByVal acte_equiv As String, ByVal prix_acte As Double, ByVal coef_autorise As Boolean, Optional ByVal debutvalid As Date = #12:00:00 AM#, Optional ByVal justePrix As Boolean = True, Optional ByVal utiliseOptionsAvancees As Boolean = False, Optional ByVal presenceListe As Boolean = False, Optional ByVal complementPrestation As String = "", Optional ByVal qualificatif_depense As String = "", Optional ByVal ancien_prix As String = "")
        Dim bddrefasp As DAO.Recordset
        ' The existing row is looked up by matching the acte_saisi argument against the acte_saisi
        ' column, within the given specialite. The table name carries the posteuro suffix.
        sqlstr = "select * from saisie_actes" & posteuro & " where acte_saisi='" & Replace(acte_saisi, "'", "''") & "' and specialite='" & special & "'"
        bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If bddrefasp.EOF And bddrefasp.BOF Then
            bddrefasp.AddNew()
            bddrefasp.Fields("specialite").Value = special
            bddrefasp.Fields("acte_saisi").Value = acte_saisi
            bddrefasp.Fields("acte").Value = acte
            bddrefasp.Fields("acte_equiv").Value = acte_equiv
            bddrefasp.Fields("prix_acte").Value = prix_acte
            bddrefasp.Fields("coef_autorise").Value = coef_autorise
            ' The default #12:00:00 AM# is the same value as DateTime.MinValue, so this test and
            ' the one in the update branch both mean that no start date was given; a new row then
            ' gets no former price at all.
            If debutvalid = #12:00:00 AM# Then
                bddrefasp.Fields("ancien_prix_acte").Value = DBNull.Value
                bddrefasp.Fields("ancien_prix_date_fin").Value = DBNull.Value
            Else
                ' When a start date is given, a new entry records a former price of 0 that ended
                ' the day before the new price starts.
                bddrefasp.Fields("ancien_prix_acte").Value = 0
                bddrefasp.Fields("ancien_prix_date_fin").Value = debutvalid.AddDays(-1)
            End If
            ' Runs after the basic fields so that a former price passed in the ancien_prix text
            ' replaces the 0 or Null written just above.
            majbase_saisieactes_options(bddrefasp, utiliseOptionsAvancees, presenceListe, complementPrestation, qualificatif_depense, ancien_prix)
            bddrefasp.Update(1, False)
        Else
            ' MAJ d'un prix
            If bddrefasp.Fields("prix_acte").Value <> prix_acte Or Not justePrix Or utiliseOptionsAvancees Or ancien_prix <> "" Then
                bddrefasp.Edit()
                ' The current price is copied into the former price only when a start date was
                ' given and the price really changes, so re-sending the same price never
                ' overwrites the stored history.
                If debutvalid <> DateTime.MinValue And bddrefasp.Fields("prix_acte").Value <> prix_acte Then
                    bddrefasp.Fields("ancien_prix_acte").Value = bddrefasp.Fields("prix_acte").Value
                    bddrefasp.Fields("ancien_prix_date_fin").Value = debutvalid.AddDays(-1)
                End If
                bddrefasp.Fields("prix_acte").Value = prix_acte
                If Not justePrix Then
                    bddrefasp.Fields("acte").Value = acte
                    bddrefasp.Fields("acte_equiv").Value = acte_equiv
                    bddrefasp.Fields("coef_autorise").Value = coef_autorise
                End If
                ' Called after the archiving step so that an explicit former price always wins
                ' over the one copied from prix_acte.
                majbase_saisieactes_options(bddrefasp, utiliseOptionsAvancees, presenceListe, complementPrestation, qualificatif_depense, ancien_prix)
                bddrefasp.Update(1, False)
            End If
        End If
        bddrefasp.Close()
        bddrefasp = Nothing
    End Sub

    ''' <summary>
    ''' Works on a recordset already in Edit or AddNew mode; the caller's Update commits these
    ''' values. pasliste holds the inverse of presenceListe. CDbl raises an error for text that is
    ''' not a number, which stops the caller before Update.
    ''' </summary>
    Private Sub majbase_saisieactes_options(ByVal rs As DAO.Recordset, ByVal utiliseOptionsAvancees As Boolean, ByVal presenceListe As Boolean, ByVal complementPrestation As String, ByVal qualificatif_depense As String, ByVal ancien_prix As String)
        If utiliseOptionsAvancees Then
            rs.Fields("pasliste").Value = Not presenceListe
            rs.Fields("COMPLEMENT_PREST").Value = complementPrestation
            rs.Fields("QUALIF_DEPENSE").Value = qualificatif_depense
        End If
        If ancien_prix <> "" Then rs.Fields("ancien_prix_acte").Value = CDbl(ancien_prix)
    End Sub

    Sub majbase_majprestation(ByVal code As String, ByVal sup As Boolean, ByVal libelle As String, ByVal forcage As String, ByVal nonsoumisemtm As Boolean, ByVal type As String, ByVal typenomenclature As String, ByVal groupefonctgeneral As String, ByVal groupefonctdetail As String, ByVal codageaffine As Boolean)
        Dim bddrefasp As DAO.Recordset
        sqlstr = "select * from prestations where code='" & Replace(code, "'", "''") & "'"
        bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' In this single-line If, both statements after Then run for a new row, so code is written
        ' only when the record is created; an existing row keeps its key and is edited.
        If bddrefasp.EOF And bddrefasp.BOF Then bddrefasp.AddNew() : bddrefasp.Fields("code").Value = code Else bddrefasp.Edit()
        bddrefasp.Fields("libelle").Value = libelle
        bddrefasp.Fields("nonsoumisemtm").Value = nonsoumisemtm
        bddrefasp.Fields("Type").Value = type
        ' Nouv. zones
        bddrefasp.Fields("codageaffine").Value = codageaffine ' possibilité de désactiver le codage affine
        bddrefasp.Fields("typenomenclature").Value = typenomenclature
        bddrefasp.Fields("groupefonctgeneral").Value = groupefonctgeneral
        bddrefasp.Fields("groupefonctdetail").Value = groupefonctdetail
        bddrefasp.Fields("forcage").Value = forcage
        ' Update(1, False) commits as a regular update without forcing over changes made by other
        ' users; the same call ends every write in this module.
        bddrefasp.Update(1, False)
        bddrefasp.Close()
        bddrefasp = Nothing
    End Sub

    Sub majbase_majprestadiv(ByVal codeprestation As String, ByVal sup As Boolean, ByVal actnatass As String, ByVal actnatasm As String, ByVal actnatasat As String, ByVal prescription As String, ByVal coefficient As String, ByVal coefmin As Single, ByVal coefmax As Single, ByVal inddepl As String, ByVal majnuit As String, ByVal trtheorRGA As Single, ByVal TRtheorAMPIN3 As Single, ByVal TRtheorAMPI As Single, ByVal TRtheorCRPCEN As Single, ByVal sdsmg As Boolean, ByVal actnatassmg As Boolean)
        Dim bddrefasp As DAO.Recordset
        sqlstr = "select * from prestadiv where codeprestation='" & Replace(codeprestation, "'", "''") & "'"

        bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Same upsert pattern as majbase_majprestation: one row per codeprestation, the key set
        ' only when the row is new.
        If Not (bddrefasp.EOF And bddrefasp.BOF) Then
            bddrefasp.Edit()
        Else
            bddrefasp.AddNew()
            bddrefasp.Fields("codeprestation").Value = codeprestation
        End If
        bddrefasp.Fields("inddepl").Value = inddepl
        bddrefasp.Fields("actnatass").Value = actnatass
        bddrefasp.Fields("actnatasm").Value = actnatasm
        bddrefasp.Fields("actnatasat").Value = actnatasat
        bddrefasp.Fields("majnuit").Value = majnuit

        ' Only "O" (any case) enables coefficients; any other value is stored as "N" and both
        ' bounds are cleared. A bound of -1 means none: coefmin -1 with coefmax 3 stores Null and
        ' 3.
        If coefficient = "O" Then
            bddrefasp.Fields("coefficient").Value = coefficient
            If IsNumeric(coefmin) And coefmin <> -1 Then
                bddrefasp.Fields("coefmin").Value = coefmin
            Else
                bddrefasp.Fields("coefmin").Value = DBNull.Value
            End If
            If IsNumeric(coefmax) And coefmax <> -1 Then
                bddrefasp.Fields("coefmax").Value = coefmax
            Else
                bddrefasp.Fields("coefmax").Value = DBNull.Value
            End If
        Else
            bddrefasp.Fields("coefficient").Value = "N"
            bddrefasp.Fields("coefmin").Value = DBNull.Value
            bddrefasp.Fields("coefmax").Value = DBNull.Value
        End If
        ' prescription and the fields below are written in both branches, so they always follow
        ' the arguments.
        bddrefasp.Fields("prescription").Value = prescription

        'champs rajoutes
        bddrefasp.Fields("trtheorRGA").Value = trtheorRGA
        bddrefasp.Fields("TRtheorAMPIN3").Value = TRtheorAMPIN3
        bddrefasp.Fields("TRtheorAMPI").Value = TRtheorAMPI
        bddrefasp.Fields("trtheorCRPCEN").Value = TRtheorCRPCEN
        bddrefasp.Fields("SDSMG").Value = sdsmg
        bddrefasp.Fields("actnatassmg").Value = actnatassmg

        bddrefasp.Update(1, False)
        bddrefasp.Close()
        bddrefasp = Nothing
    End Sub

    Sub majbase_majprestaqual(ByVal codeprestation As String, ByVal sup As Boolean, ByVal conjointdivorce As Boolean, ByVal conjoint As Boolean, ByVal concubin As Boolean, ByVal collateral As Boolean, ByVal assure As Boolean, ByVal conjointsepare As Boolean, ByVal nonremb As Boolean, ByVal entente As Boolean, ByVal exigence As Boolean, ByVal deplanp As Boolean, ByVal conjointveuf As Boolean, ByVal enfant As Boolean, ByVal autreayantdroit As Boolean, ByVal da As Boolean, ByVal dm As Boolean, ByVal daed As Boolean, ByVal dmde As Boolean, ByVal ageminm As String, ByVal agemina As String, ByVal agemaxm As String, ByVal agemaxa As String)
        sqlstr = "select * from prestaqual where codeprestation='" & Replace(codeprestation, "'", "''") & "'"

        Dim bddrefasp As DAO.Recordset
        bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' Creates the prestaqual row when missing; majbase_majCompatibilitePrestation depends on
        ' that row existing.
        If Not (bddrefasp.EOF And bddrefasp.BOF) Then
            bddrefasp.Edit()
        Else
            bddrefasp.AddNew()
            bddrefasp.Fields("codeprestation").Value = codeprestation
        End If

        bddrefasp.Fields("conjointdivorce").Value = conjointdivorce
        bddrefasp.Fields("conjoint").Value = conjoint
        bddrefasp.Fields("concubin").Value = concubin
        bddrefasp.Fields("collateral").Value = collateral
        bddrefasp.Fields("assure").Value = assure
        bddrefasp.Fields("conjointsepare").Value = conjointsepare
        bddrefasp.Fields("nonremb").Value = nonremb
        bddrefasp.Fields("entente").Value = entente
        bddrefasp.Fields("exigence").Value = exigence
        bddrefasp.Fields("deplanp").Value = deplanp
        bddrefasp.Fields("conjointveuf").Value = conjointveuf
        bddrefasp.Fields("enfant").Value = enfant
        bddrefasp.Fields("autreayantdroit").Value = autreayantdroit
        bddrefasp.Fields("da").Value = da
        bddrefasp.Fields("dm").Value = dm
        bddrefasp.Fields("daed").Value = daed
        bddrefasp.Fields("dmde").Value = dmde
        ' An empty string stores Null; otherwise Val reads the leading number, so "12" gives 12,
        ' "12 ans" also gives 12, and text with no leading digits gives 0.
        If ageminm <> "" Then bddrefasp.Fields("ageminm").Value = Val(ageminm) Else bddrefasp.Fields("ageminm").Value = DBNull.Value
        If agemina <> "" Then bddrefasp.Fields("agemina").Value = Val(agemina) Else bddrefasp.Fields("agemina").Value = DBNull.Value
        If agemaxm <> "" Then bddrefasp.Fields("agemaxm").Value = Val(agemaxm) Else bddrefasp.Fields("agemaxm").Value = DBNull.Value
        If agemaxa <> "" Then bddrefasp.Fields("agemaxa").Value = Val(agemaxa) Else bddrefasp.Fields("agemaxa").Value = DBNull.Value

        bddrefasp.Update(1, False)
        bddrefasp.Close()
        bddrefasp = Nothing
    End Sub

    ''' <summary>
    ''' Writes the T2Bis columns into the prestaqual row of the service; the integer values are
    ''' stored as given.
    ''' </summary>
    Sub majbase_majCompatibilitePrestation(ByVal codeprestation As String, ByVal T2Bis_NC_BS_CMU_ACS As Integer, ByVal T2Bis_NC_BS_Autres As Integer, ByVal T2Bis_S1_Contrat_Optam As Integer, ByVal T2Bis_S1_Contrat_Aucun As Integer, ByVal T2Bis_S2_Contrat_Optam As Integer, ByVal T2Bis_S2_Contrat_Aucun_BS_CMU_ACS As Integer, ByVal T2Bis_S2_Contrat_Aucun_BS_Autres As Integer)
        sqlstr = "select * from prestaqual where codeprestation='" & Replace(codeprestation, "'", "''") & "'"

        Dim bddrefasp As DAO.Recordset
        bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' Unlike the other routines, this one never adds a row: without an existing prestaqual
        ' record it closes and returns with nothing written.
        If Not (bddrefasp.EOF And bddrefasp.BOF) Then
            bddrefasp.Edit()
        Else
            ' Enregistrement manquant !
            bddrefasp.Close()
            bddrefasp = Nothing
            Exit Sub
        End If

        bddrefasp.Fields("T2Bis_NC_BS_CMU_ACS").Value = T2Bis_NC_BS_CMU_ACS
        bddrefasp.Fields("T2Bis_NC_BS_Autres").Value = T2Bis_NC_BS_Autres
        bddrefasp.Fields("T2Bis_S1_Contrat_Optam").Value = T2Bis_S1_Contrat_Optam
        bddrefasp.Fields("T2Bis_S1_Contrat_Aucun").Value = T2Bis_S1_Contrat_Aucun
        bddrefasp.Fields("T2Bis_S2_Contrat_Optam").Value = T2Bis_S2_Contrat_Optam
        bddrefasp.Fields("T2Bis_S2_Contrat_Aucun_BS_CMU_ACS").Value = T2Bis_S2_Contrat_Aucun_BS_CMU_ACS
        bddrefasp.Fields("T2Bis_S2_Contrat_Aucun_BS_Autres").Value = T2Bis_S2_Contrat_Aucun_BS_Autres

        bddrefasp.Update(1, False)
        bddrefasp.Close()
        bddrefasp = Nothing
    End Sub

    Sub majbase_majT153(ByVal prestation As String, ByVal sup As Boolean, ByVal exclups As Boolean)
        Dim bddrefasp As DAO.Recordset
        ' Looks only for the generic rows of the service, those whose acteccam, justifexo and
        ' natureassu are all empty or Null. The snapshot opened here is read-only, so every write
        ' below reopens the query as a dynaset.
        sqlstr = "select * from T153 where prestation='" & Replace(prestation, "'", "''") & "' and (acteccam='' or acteccam is null) and (justifexo='' or justifexo is null) and (natureassu='' or natureassu is null)"
        bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' With no generic row, only exclups True leads to any work; with exclups False nothing is
        ' written.
        If bddrefasp.EOF And bddrefasp.BOF Then
            'si la prestation n'est pas dans la table 153
            If Not exclups Then
            Else
                bddrefasp.Close()
                bddrefasp = Nothing
                'alors, vérifier qu'il y a des lignes 153 pour cette presta.
                sqlstr = "select * from T153 where prestation='" & Replace(prestation, "'", "''") & "'"
                ' Second check on all T153 rows of the service, whatever their other columns: a
                ' row is added only when the service has none at all.
                bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If bddrefasp.EOF And bddrefasp.BOF Then
                    bddrefasp.Close()
                    bddrefasp = Nothing
                    'cas ou la presta existe dans la nomenclature mais pas dans la 153.
                    sqlstr = "select * from T153 where prestation='" & Replace(prestation, "'", "''") & "'"
                    bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                    ' The new row sets only prestation, leaving acteccam, justifexo and natureassu
                    ' as the table defaults give them.
                    bddrefasp.AddNew()
                    bddrefasp.Fields("prestation").Value = prestation
                    bddrefasp.Update(1, False)
                Else

                End If
            End If

        Else
            'si la prestation est dans la table 153
            If Not exclups Then
                ' A generic row exists and exclups is False: sqlstr still holds the generic query,
                ' so reopening it as a dynaset positions on the first generic row, and Delete
                ' removes only that current row.
                bddrefasp.Close()
                bddrefasp = Nothing
                bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                bddrefasp.Delete()
            Else
            End If
        End If
        ' Every branch leaves bddrefasp open on some recordset, so this final close covers them
        ' all.
        bddrefasp.Close()
        bddrefasp = Nothing
    End Sub

    Sub majbase_majprestaass(ByVal prestaSecondaire As String, ByVal sup As Boolean, ByVal prestaSupport As String, ByVal specia As Integer)
        Dim bddrefasp As DAO.Recordset
        ' An association is keyed by the secondary service, the supporting service and the numeric
        ' specialty, which is concatenated unquoted into the query.
        sqlstr = "select * from prestaass where presta='" & Replace(prestaSecondaire, "'", "''") & "' and associe='" & Replace(prestaSupport, "'", "''") & "' and specia=" & specia
        bddrefasp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' With sup True an existing association is removed, otherwise it is left as is; a missing
        ' one is added only when sup is False. Delete acts on the current record, so only the
        ' first matching row goes.
        If Not (bddrefasp.EOF And bddrefasp.BOF) Then
            If sup Then
                bddrefasp.Delete()
            Else
            End If
        Else
            'l'association n'existe pas dans la base
            'ajout de l'association
            If Not sup Then
                bddrefasp.AddNew()
                bddrefasp.Fields("presta").Value = prestaSecondaire
                bddrefasp.Fields("associe").Value = prestaSupport
                bddrefasp.Fields("specia").Value = specia
                bddrefasp.Update(1, False)
            End If
        End If
        bddrefasp.Close()
        bddrefasp = Nothing
    End Sub

    ' lancé manuellement
    Sub nettoyerPrixprestation(ByVal presta As String, ByVal debutvaliditeNouvelleDate As Date)
        Dim ensPrix As DAO.Recordset
        ' Reads every price period of the service in the price table chosen by posteuro.
        sqlstr = "select * from prixprest" & posteuro & " where prestation='" & Replace(presta, "'", "''") & "'"
        ensPrix = bdd.OpenRecordset(sqlstr)
        If ensPrix.BOF And ensPrix.EOF Then ensPrix.Close() : Exit Sub
        Do While Not ensPrix.EOF
            ' A period whose start falls after its end has its start reset to a fixed date before
            ' the overlap test below, which then reads the corrected value.
            If CDate(ensPrix.Fields("debutvalid").Value) > CDate(ensPrix.Fields("finvalid").Value) Then
                ' Erreur de saisie classique
                ensPrix.Edit()
                ensPrix.Fields("debutvalid").Value = CDate("01/07/2005")
                ensPrix.Update()
            End If
            ' A period strictly containing the new start date is closed the day before it: a
            ' period running from day 1 to day 30 with a new start on day 15 ends on day 14.
            ' Periods starting on or after the new date, or ending on or before it, are kept.
            If debutvaliditeNouvelleDate > ensPrix.Fields("debutvalid").Value And debutvaliditeNouvelleDate < ensPrix.Fields("finvalid").Value Then
                ' Suppression classique, ou correction de dates 
                ensPrix.Edit()
                ensPrix.Fields("finvalid").Value = DateAdd(DateInterval.Day, -1, debutvaliditeNouvelleDate)
                ensPrix.Update()
            End If
            ensPrix.MoveNext()
        Loop
        ensPrix.Close()

    End Sub

    Sub supprimerPrestationSaisieActes(ByVal presta As String)
        Dim sa As DAO.Recordset, prix As Double
        ' Matches on acte_saisi only, so the entry is removed for every specialty at once.
        sqlstr = "select * from saisie_actes" & posteuro & " where acte_saisi='" & Replace(presta, "'", "''") & "'"
        sa = bdd.OpenRecordset(sqlstr)
        If sa.BOF And sa.EOF Then sa.Close() : Exit Sub
        Do While Not sa.EOF
            prix = sa.Fields("prix_acte").Value
            ' After Delete the deleted row stays current, so MoveNext is needed to reach the next
            ' one; without it the loop would keep working on the deleted record.
            sa.Delete()
            sa.MoveNext()
        Loop
        sa.Close()
    End Sub

#End Region

End Module
