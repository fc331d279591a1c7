Option Compare Text

Partial Module majbaseref

#Region "Prestations d'une sélection"

    ' The same updates as majbase_majprixprest, majbase_majsaisieactes, majbase_majprestation,
    ' majbase_majprestadiv and majbase_majprestaqual, on the recordset that the caller has already
    ' opened on the act's row (empty when the act has none yet). The caller closes it.

    Public Sub majbase_majprixprest_selection(ByRef rs As DAO.Recordset, ByVal prestation As String, ByVal specia As Integer, ByVal zonetarif As Integer, ByVal prixconv As Double, ByVal prixauto As Double, ByVal convention As Integer, ByVal majornuit As Double, ByVal majordjf As Double, ByVal debutvalid As Date, ByVal finvalid As Date, ByVal sup As Boolean)
        Dim nums As DAO.Recordset
        Dim numpp As Integer
        ' The highest numero is read from the whole table named prixprest plus posteuro, not from
        ' the caller's recordset, and it is read before any row is added. A new period row then
        ' gets that maximum plus one: with numbers up to 120 in the table, the new row is 121.
        sqlstr = "select max(numero) as maxnum from prixprest" & posteuro
        nums = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        numpp = zerosinull(nums.Fields("maxnum"))
        nums.Close()
        nums = Nothing
        ' An empty recordset goes straight to AddNew, so the act's first price period is inserted
        ' with no earlier row to close.
        If Not (rs.EOF And rs.BOF) Then
            ' When the current row starts on the same day as debutvalid, only prixconv, majornuit
            ' and majordjf are rewritten on that row and no new row is made. zonetarif, prixauto,
            ' convention and finvalid keep their stored values.
            If rs.Fields("debutvalid").Value = Format(debutvalid, "dd/MM/yyyy") Then
                rs.Edit()
                rs.Fields("prixconv").Value = prixconv
                rs.Fields("majornuit").Value = majornuit
                rs.Fields("majordjf").Value = majordjf
                rs.Update()
                Exit Sub
            End If
            rs.Edit()
            ' Otherwise the current row is closed on the day before the new start. A new period
            ' beginning on day D ends the old one on day D-1, so the two periods do not overlap.
            rs.Fields("finvalid").Value = DateAdd(DateInterval.Day, -1, debutvalid)
            rs.Update()
        End If
        ' The new period row carries every value passed in, including finvalid exactly as the
        ' caller gives it.
        rs.AddNew()
        rs.Fields("numero").Value = numpp + 1
        rs.Fields("specia").Value = specia
        rs.Fields("Prestation").Value = prestation
        rs.Fields("zonetarif").Value = zonetarif
        rs.Fields("prixconv").Value = prixconv
        rs.Fields("prixauto").Value = prixauto
        rs.Fields("convention").Value = convention
        rs.Fields("majornuit").Value = majornuit
        rs.Fields("majordjf").Value = majordjf
        rs.Fields("debutvalid").Value = debutvalid
        rs.Fields("finvalid").Value = finvalid
        rs.Update()
    End Sub

    Public Sub majbase_majsaisieactes_selection(ByRef rs As DAO.Recordset, ByVal acte As String, ByVal acte_saisi As String, ByVal special As String, ByVal acte_equiv As String, ByVal prix_acte As Double, ByVal coef_autorise As Boolean, ByVal debutvalid As Date, ByVal justePrix As Boolean, ByVal utiliseOptionsAvancees As Boolean, ByVal presenceListe As Boolean, ByVal complementPrestation As String, ByVal qualificatif_depense As String, ByVal ancien_prix As String)
        ' With no row yet, the act is inserted with its price, and the history fields depend on
        ' whether a start date was given.
        If rs.EOF And rs.BOF Then
            rs.AddNew()
            rs.Fields("specialite").Value = special
            rs.Fields("acte_saisi").Value = acte_saisi
            rs.Fields("acte").Value = acte
            rs.Fields("acte_equiv").Value = acte_equiv
            rs.Fields("prix_acte").Value = prix_acte
            rs.Fields("coef_autorise").Value = coef_autorise
            ' Date.MinValue stands for no start date, and then the old price is left Null. With a
            ' date, the old price is set to 0 and its end date to the day before debutvalid.
            If debutvalid = Date.MinValue Then
                rs.Fields("ancien_prix_acte").Value = DBNull.Value
            Else
                rs.Fields("ancien_prix_acte").Value = 0
                rs.Fields("ancien_prix_date_fin").Value = debutvalid.AddDays(-1)
            End If
            rs.Update()
        ElseIf rs.Fields("prix_acte").Value <> prix_acte Then
            rs.Edit()
            ' With a start date, the price being replaced moves to ancien_prix_acte and ends the
            ' day before the new one. For example, a price changing from 10 to 12 from day D
            ' stores 10 ending on D-1 and 12 as current. Without a date, the price is overwritten
            ' and the stored history is kept.
            If debutvalid <> Date.MinValue Then
                rs.Fields("ancien_prix_acte").Value = rs.Fields("prix_acte").Value
                rs.Fields("ancien_prix_date_fin").Value = debutvalid.AddDays(-1)
            End If
            rs.Fields("prix_acte").Value = prix_acte
            rs.Update()
        End If
    End Sub

    ''' <summary>
    ''' forcage is written only when given: "A" for a new act, "C" for an act changed by hand.
    ''' </summary>
    Public Sub majbase_majprestation_selection(ByRef rs As DAO.Recordset, ByVal code As String, ByVal libelle As String, ByVal forcage As String, ByVal nonsoumisemtm As Boolean, ByVal type As String, ByVal typenomenclature As String, ByVal groupefonctgeneral As String, ByVal groupefonctdetail As String, ByVal codageaffine As Boolean)
        ' The key code is written only on a new row. An existing row keeps its stored code.
        If rs.EOF And rs.BOF Then
            rs.AddNew()
            rs.Fields("code").Value = code
        Else
            rs.Edit()
            rs.Fields("nonsoumisemtm").Value = nonsoumisemtm
        End If
        ' These fields are written in both branches, between AddNew or Edit and the single Update
        ' below, so a new row and an edited row end with the same values.
        rs.Fields("libelle").Value = libelle
        rs.Fields("Type").Value = type
        rs.Fields("codageaffine").Value = codageaffine
        rs.Fields("typenomenclature").Value = typenomenclature
        rs.Fields("groupefonctgeneral").Value = groupefonctgeneral
        rs.Fields("groupefonctdetail").Value = groupefonctdetail
        If forcage <> "" Then rs.Fields("forcage").Value = forcage
        rs.Update()
    End Sub

    Public Sub majbase_majprestadiv_selection(ByRef rs As DAO.Recordset, ByVal codeprestation As String, ByVal actnatass As String, ByVal actnatasm As String, ByVal actnatasat As String, ByVal prescription As String, ByVal coefficient As String, ByVal coefmin As Single, ByVal coefmax As Single, ByVal inddepl As String, ByVal majnuit As String, ByVal trtheorRGA As Single, ByVal TRtheorAMPIN3 As Single, ByVal TRtheorAMPI As Single, ByVal TRtheorCRPCEN As Single, ByVal sdsmg As Boolean, ByVal actnatassmg As Boolean)
        ' Whether the row exists or not, every field below is written, codeprestation included, so
        ' the row ends holding exactly the arguments.
        If Not (rs.EOF And rs.BOF) Then
            rs.Edit()
        Else
            rs.AddNew()
        End If
        rs.Fields("codeprestation").Value = codeprestation
        rs.Fields("inddepl").Value = inddepl
        rs.Fields("actnatass").Value = actnatass
        rs.Fields("actnatasm").Value = actnatasm
        rs.Fields("actnatasat").Value = actnatasat
        rs.Fields("majnuit").Value = majnuit
        ' A bound of -1 means no bound and is stored as Null.
        rs.Fields("coefficient").Value = IIf(coefficient = "O", "O", "N")
        ' Example: coefficient "O" with coefmin -1 and coefmax 2.5 stores Null and 2.5.
        ' Coefficient "N" with the same bounds stores Null and Null.
        rs.Fields("coefmin").Value = IIf(coefficient = "O" And coefmin <> -1, coefmin, DBNull.Value)
        rs.Fields("coefmax").Value = IIf(coefficient = "O" And coefmax <> -1, coefmax, DBNull.Value)
        rs.Fields("prescription").Value = prescription
        rs.Fields("trtheorRGA").Value = trtheorRGA
        rs.Fields("TRtheorAMPIN3").Value = TRtheorAMPIN3
        rs.Fields("TRtheorAMPI").Value = TRtheorAMPI
        rs.Fields("trtheorCRPCEN").Value = TRtheorCRPCEN
        rs.Fields("SDSMG").Value = sdsmg
        rs.Fields("actnatassmg").Value = actnatassmg
        rs.Update()
    End Sub

    Public Sub majbase_majprestaqual_selection(ByRef rs As DAO.Recordset, ByVal codeprestation As String, ByVal conjointdivorce As Boolean, ByVal conjoint As Boolean, ByVal concubin As Boolean, ByVal collateral As Boolean, ByVal assure As Boolean, ByVal conjointsepare As Boolean, ByVal nonremb As Boolean, ByVal entente As Boolean, ByVal exigence As Boolean, ByVal deplanp As Boolean, ByVal conjointveuf As Boolean, ByVal enfant As Boolean, ByVal autreayantdroit As Boolean, ByVal da As Boolean, ByVal dm As Boolean, ByVal daed As Boolean, ByVal dmde As Boolean, ByVal ageminm As String, ByVal agemina As String, ByVal agemaxm As String, ByVal agemaxa As String)
        ' This uses the same write-everything pattern as the previous method: Edit on an existing
        ' row, AddNew otherwise, then one Update.
        If Not (rs.EOF And rs.BOF) Then
            rs.Edit()
        Else
            rs.AddNew()
        End If
        rs.Fields("codeprestation").Value = codeprestation
        rs.Fields("conjointdivorce").Value = conjointdivorce
        rs.Fields("conjoint").Value = conjoint
        rs.Fields("concubin").Value = concubin
        rs.Fields("collateral").Value = collateral
        rs.Fields("assure").Value = assure
        rs.Fields("conjointsepare").Value = conjointsepare
        rs.Fields("nonremb").Value = nonremb
        rs.Fields("entente").Value = entente
        rs.Fields("exigence").Value = exigence
        rs.Fields("deplanp").Value = deplanp
        rs.Fields("conjointveuf").Value = conjointveuf
        rs.Fields("enfant").Value = enfant
        rs.Fields("autreayantdroit").Value = autreayantdroit
        rs.Fields("da").Value = da
        rs.Fields("dm").Value = dm
        rs.Fields("daed").Value = daed
        rs.Fields("dmde").Value = dmde
        ' An empty age string is stored as Null. Otherwise Val takes the leading number, so "12"
        ' and "12 ans" both store 12, and a string with no leading digits stores 0.
        If ageminm <> "" Then rs.Fields("ageminm").Value = Val(ageminm) Else rs.Fields("ageminm").Value = DBNull.Value
        If agemina <> "" Then rs.Fields("agemina").Value = Val(agemina) Else rs.Fields("agemina").Value = DBNull.Value
        If agemaxm <> "" Then rs.Fields("agemaxm").Value = Val(agemaxm) Else rs.Fields("agemaxm").Value = DBNull.Value
        If agemaxa <> "" Then rs.Fields("agemaxa").Value = Val(agemaxa) Else rs.Fields("agemaxa").Value = DBNull.Value
        rs.Update()
    End Sub

#End Region

#Region "Tables de référence d'une ligne de mise à jour"

    ' The reference rows that an NGAP update line names (Interface_teleservices_entree.appliquerLigneNGAP):
    ' each row is found by its key, added when missing, and removed instead when sup is set.

    Private Function ouvrirSelection(ByVal requete As String, ByVal ParamArray valeurs() As Object) As DAO.Recordset
        ' An empty name makes the QueryDef temporary, so it is not saved in the database.
        ' Parameters are bound by position, so valeurs must follow the order of the PARAMETERS
        ' clause in requete.
        Dim qdf As DAO.QueryDef = bdd.CreateQueryDef("", requete)
        For i As Integer = 0 To valeurs.Length - 1
            qdf.Parameters(i).Value = valeurs(i)
        Next
        ' A dynaset is returned so that callers can AddNew, Edit and Delete through it, and each
        ' caller closes it.
        Return qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
    End Function

    ''' <summary>
    ''' The T153 row of the act with this CCAM act, exemption justification and kind of insurance
    ''' (all empty: the act's own row, as the three-argument form keeps it) exists when the act is
    ''' excluded from the care pathway for them, and does not otherwise.
    ''' </summary>
    Public Sub majbase_majT153(ByVal prestation As String, ByVal sup As Boolean, ByVal acteccam As String, ByVal exclups As Boolean, ByVal justifexo As String, ByVal natureassu As String)
        ' Each iif turns a Null column into an empty string, so an empty argument matches a row
        ' where that column is Null. All four values must match for the row to be found.
        Dim rs As DAO.Recordset = ouvrirSelection("PARAMETERS pprest Text ( 255 ), pccam Text ( 255 ), pjust Text ( 255 ), pnat Text ( 255 ); select * from T153 where prestation=[pprest] and iif(acteccam is null,'',acteccam)=[pccam] and iif(justifexo is null,'',justifexo)=[pjust] and iif(natureassu is null,'',natureassu)=[pnat]", prestation, acteccam, justifexo, natureassu)
        If rs.EOF And rs.BOF Then
            ' A missing row is added only when exclups is set and sup is not. Otherwise nothing is
            ' written.
            If exclups And Not sup Then
                rs.AddNew()
                rs.Fields("prestation").Value = prestation
                ' Empty values are left Null, which the iif tests in the query read back as empty,
                ' so the same arguments find this row on the next call.
                If acteccam <> "" Then rs.Fields("acteccam").Value = acteccam
                If justifexo <> "" Then rs.Fields("justifexo").Value = justifexo
                If natureassu <> "" Then rs.Fields("natureassu").Value = natureassu
                rs.Update()
            End If
        ElseIf Not exclups Or sup Then
            rs.Delete()
        End If
        ' The recordset is opened and closed here, unlike the selection methods above, which leave
        ' closing to the caller.
        rs.Close()
    End Sub

    ''' <summary>
    ''' The act in the rule table T21X number notable.
    ''' </summary>
    Public Sub majbase_majT21X(ByVal notable As Integer, ByVal presta As String, ByVal sup As Boolean)
        ' notable is passed as a Long parameter and presta as text, and the row holds only these
        ' two values.
        Dim rs As DAO.Recordset = ouvrirSelection("PARAMETERS pnum Long, ppresta Text ( 255 ); select * from T21X where notable=[pnum] and presta=[ppresta]", notable, presta)
        ' Adding a pair that already exists, or removing one that is missing, does nothing, so a
        ' repeated update line leaves the table unchanged.
        If rs.EOF And rs.BOF Then
            If Not sup Then
                rs.AddNew()
                rs.Fields("notable").Value = notable
                rs.Fields("presta").Value = presta
                rs.Update()
            End If
        ElseIf sup Then
            rs.Delete()
        End If
        rs.Close()
    End Sub

    ''' <summary>
    ''' A specialty with its fields in the order the reference table update copies them.
    ''' </summary>
    Public Sub majbase_majspecialite(ByVal code As Integer, ByVal libelle As String, ByVal ouvratp As Boolean, ByVal autorisessvitale As Boolean, ByVal adsagemin As Integer, ByVal adsagemax As Integer, ByVal hadsagemin As Integer, ByVal hadsagemax As Integer, ByVal excluparc As Boolean)
        ' There is no sup argument here. The specialty is inserted when its code is missing, and
        ' otherwise every listed field is overwritten.
        Dim rs As DAO.Recordset = ouvrirSelection("PARAMETERS pcode Long; select * from specialites where code=[pcode]", code)
        If rs.EOF And rs.BOF Then
            rs.AddNew()
            rs.Fields("code").Value = code
        Else
            rs.Edit()
        End If
        rs.Fields("libelle").Value = libelle
        rs.Fields("ouvratp").Value = ouvratp
        rs.Fields("autorisessvitale").Value = autorisessvitale
        rs.Fields("adsagemin").Value = adsagemin
        rs.Fields("adsagemax").Value = adsagemax
        rs.Fields("hadsagemin").Value = hadsagemin
        rs.Fields("hadsagemax").Value = hadsagemax
        rs.Fields("excluparc").Value = excluparc
        rs.Update()
        rs.Close()
    End Sub

    ''' <summary>
    ''' The list of specialties ("1-80", "1,21,24-29") that may bill the act.
    ''' </summary>
    Public Sub majbase_majPrestaSpecialites(ByVal prestation As String, ByVal specialites As String)
        ' The table keeps one row per prestation. Its specialties string is replaced as a whole
        ' and stored exactly as given, without being parsed here.
        Dim rs As DAO.Recordset = ouvrirSelection("PARAMETERS pprest Text ( 255 ); select * from PrestaSpecialites where prestation=[pprest]", prestation)
        If rs.EOF And rs.BOF Then
            rs.AddNew()
            rs.Fields("prestation").Value = prestation
        Else
            rs.Edit()
        End If
        rs.Fields("specialites").Value = specialites
        rs.Update()
        rs.Close()
    End Sub

#End Region

End Module
