' Loads payment modes and third-party payers from the database into label lists for the screens,
' while keeping their identifiers in the parallel lists listeIdentifiantsReglements and
' listeIdentifiantsTiersPayants, so a list index chosen on screen maps back to an identifier.
' Entered payments are kept in the shared ereglement structure, whose slots 1 to nbpai are read
' back as details, as the current mode and at save time. enregistrerReglement saves through
' savag2035, enregactes and enregpaiement. Bank browsing shares the bqmed recordset, which
' ouvrirRemiseEnBanque must open first. Other functions query paiements, retourpaiements and
' stockage_FSE for totals or hand work to mag2035, mreglement and majcsv.
Imports Microsoft.VisualBasic.Compatibility

Public Module interface_entree_reglement
    ''' <summary>initialise la structure verrue des réglements</summary>
    Public Sub initialiserReglement()
        ' A count of zero makes getListeReglementDetails return an empty list and getModeReglement
        ' return -1.
        ereglement.nbpai = 0
        ereglement.Initialize()
    End Sub
    ''' <summary>set le type de reglement</summary>
    Public Function setReglement(indexReglement As Short) As Boolean
        ' indexReglement is a position in the list built by chargerListeReglement. Identifier 10
        ' can only be present when that list was loaded with the reglementapresvitale option;
        ' choosing it returns False and leaves the slot unchanged.
        If listeIdentifiantsReglements.Item(indexReglement) = 10 Then
            Return False
        Else
            ' The index, not the identifier, is stored in the current slot; callers translate it
            ' through listeIdentifiantsReglements later.
            ereglement.pai(ereglement.nbpai).modereg = indexReglement
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns labels in the same order as the identifiers appended to listeIdentifiantsReglements,
    ''' so label i and identifier i describe the same row. Must run before setReglement,
    ''' getModeReglement, getListeReglementDetails or enregistrerReglement index into that list.
    ''' </summary>
    Public Function chargerListeReglement() As List(Of String)
        Dim sqlstr As String
        Dim rs As DAO.Recordset
        Dim modeReglements As List(Of String)

        declare32.GetPrivateProfileint("general", "lienag2035", 0, tcecini)
        modeReglements = New List(Of String)
        ' Clearing first keeps the label list and the identifier list the same length when the
        ' list is reloaded.
        listeIdentifiantsReglements.Clear()
        ' Any nonzero ini value lists every mode; the default 0 keeps only identifiers below 10.
        If declare32.GetPrivateProfileint("options", "reglementapresvitale", 0, tcecini) Then
            ''Le reglement se fait aprés la facturation vitale, les modes affichés doivent étre tenant compte de cette information
            sqlstr = "select * from modereglement"
        Else
            sqlstr = "select * from modereglement where ident<10"
        End If
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF both true means no rows; an empty label list is returned and the identifier
        ' list stays empty.
        If Not (rs.EOF And rs.BOF) Then
            Do Until rs.EOF
                modeReglements.Add(videsinull(rs.Fields("libelle")))
                ' Label and identifier are appended in the same iteration, which keeps the two
                ' lists aligned row for row.
                listeIdentifiantsReglements.Add(zerosinull(rs.Fields("ident")))
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
        Return modeReglements

    End Function
    ''' <summary>
    ''' Fills seven fixed identifiers (0 to 5 and 99) with no database access and no labels,
    ''' replacing whatever chargerListeTiersPayants loaded.
    ''' </summary>
    Public Sub chargerDateListeTiersPayantsDefaut()
        listeIdentifiantsTiersPayants.Clear()
        listeIdentifiantsTiersPayants.Add(0)
        listeIdentifiantsTiersPayants.Add(1)
        listeIdentifiantsTiersPayants.Add(2)
        listeIdentifiantsTiersPayants.Add(3)
        listeIdentifiantsTiersPayants.Add(4)
        listeIdentifiantsTiersPayants.Add(5)
        listeIdentifiantsTiersPayants.Add(99)
    End Sub
    ''' <summary>
    ''' Same paired-list pattern for payers; reglementpartiel converts the chosen index through
    ''' listeIdentifiantsTiersPayants.
    ''' </summary>
    Public Function chargerListeTiersPayants() As List(Of String)
        Dim sqlstr As String
        Dim rs As DAO.Recordset
        Dim tiersPayants As New List(Of String)

        listeIdentifiantsTiersPayants.Clear()

        sqlstr = "select * from tierspayant"
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (rs.EOF And rs.BOF) Then
            Do Until rs.EOF
                listeIdentifiantsTiersPayants.Add(zerosinull(rs.Fields("ident")))
                tiersPayants.Add(videsinull(rs.Fields("libelle")))
                rs.MoveNext()
            Loop

            ' The extra entry is added only when the table has rows and the lienag2035 key equals
            ' 1. Being last, its index equals the row count: with 4 rows, index 4 maps to 99.
            If declare32.GetPrivateProfileint("general", "lienag2035", 0, tcecini) = 1 Then
                listeIdentifiantsTiersPayants.Add(99)
                tiersPayants.Add("Paiement par le patient suivant")
            End If
        End If
        rs.Close()
        rs = Nothing
        Return tiersPayants
    End Function
    Public Function getListeReglementDetails() As List(Of String)
        Dim reglementDetails = New List(Of String)

        If ereglement.nbpai > 0 Then
            Dim ideb As Short = ereglement.nbpai
            ' Slots 1 to nbpai are listed. typetp is the payer's identifier and modereg an index,
            ' and the line shows the identifiers, not labels.
            For i As Short = 1 To ideb
                ' The amount keeps two decimals, so 12.5 shows as 12.50; typetp is trimmed of
                ' padding.
                reglementDetails.Add(Trim(ereglement.pai(i).typetp) & "  " & listeIdentifiantsReglements.Item(ereglement.pai(i).modereg) & vbTab & "  " & VB6.Format(ereglement.pai(i).montantpaye, "#####0.00") & vbTab & vbTab & (ereglement.pai(i).codbanq))
            Next
        End If
        Return reglementDetails
    End Function
    ''' <summary>
    ''' Gives the identifier of the mode in the last slot, or -1 when no payment is recorded.
    ''' </summary>
    Public Function getModeReglement() As Integer
        If ereglement.nbpai > 0 Then
            Return listeIdentifiantsReglements.Item(ereglement.pai(ereglement.nbpai).modereg)
        Else
            Return -1
        End If
    End Function
    Public Sub enregregfsetla(nofact As Integer)
        mreglement.enregregfsetla(nofact)
    End Sub
    ''' <summary>
    ''' indexTiersPayant is a list index turned into a payer identifier here, so the payer list must
    ''' be loaded; an index outside it throws ArgumentOutOfRangeException. montantRegle is passed by
    ''' reference through to mreglement.
    ''' </summary>
    Public Function reglementpartiel(ByRef montantRegle As String, indexReglement As Integer, indexTiersPayant As Integer, payeur As String, montantAPayer As String, codeBanque As String, dateEncaissement As String, banqueHorsRegion As Boolean) As Integer
        Return mreglement.reglementpartiel(montantRegle, indexReglement, listeIdentifiantsTiersPayants.Item(indexTiersPayant), payeur, montantAPayer, codeBanque, dateEncaissement, banqueHorsRegion)
    End Function
    Public Sub enregistrerReglement(params As parametresSauvegardeReglement, exportVersAg2035 As Boolean, reglementSeul As Boolean)
        Dim moderglt As Integer = 0
        ' The mode is that of the last payment (slot nbpai) and stays 0 when pai is not allocated.
        If ereglement.pai IsNot Nothing Then
            moderglt = listeIdentifiantsReglements.Item(ereglement.pai(ereglement.nbpai).modereg)
        End If

        Dim iMax As Integer
        Dim optionSave As Short
        ' optionSave is 1 when only the settlement is exported, otherwise 0.
        If exportVersAg2035 Then
            optionSave = 0
            If reglementSeul Then optionSave = 1
            ' A failed export restores the cursor and returns before anything is written to the
            ' history.
            If Not savag2035(params, optionSave) Then
                Cursor.Current = declare32.vbnormal

                Exit Sub
            End If
        End If

        iMax = nombrefse
        ' With reglementSeul a single pass runs; otherwise one pass per sheet counted by
        ' nombrefse.
        If reglementSeul Then iMax = 1

        ' indicefse is not declared here, so each pass sets that shared variable before enregactes
        ' and enregpaiement run.
        For indicefse = 1 To iMax  'enregistre les reglements dns histo
            enregactes(params.nomCompletPatient)
            ' Names longer than 50 characters are cut to their first 50; shorter names pass
            ' unchanged.
            enregpaiement(params.tpAmo, params.tpComp, params.dateFeuilleDeSoins, Left(params.nomCompletPatient, 50), moderglt)
        Next
    End Sub
    Public Sub exporterLigneRetourVersAg2035(ligne As ligneRetour, marquertraités As Short)
        mag2035.exporterLigneRetourVersAg2035(ligne, marquertraités)
    End Sub
    ''' <summary>
    ''' Needs bqmed positioned on a row, so ouvrirRemiseEnBanque must succeed first. The three
    ''' account parts are joined with slashes.
    ''' </summary>
    Public Function getlibelleBanqueCourante() As String
        Return videsinull(bqmed.Fields("codebanque")) & "/" & videsinull(bqmed.Fields("codeguichet")) & "/" & videsinull(bqmed.Fields("numerodecompte"))
    End Function
    ''' <summary>
    ''' Steps back one row; if that passes the start, MoveFirst puts the cursor back on the first
    ''' row so bqmed stays on a record. Returns False only when already before the first row.
    ''' </summary>
    Public Function selectBanquePrecedente() As Boolean
        If Not bqmed.BOF Then
            bqmed.MovePrevious()
            If bqmed.BOF Then bqmed.MoveFirst()
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Mirror of selectBanquePrecedente: past the end, MoveLast returns to the last row; False only
    ''' when already past the end.
    ''' </summary>
    Public Function selectBanqueSuivante() As Boolean
        If Not bqmed.EOF Then
            bqmed.MoveNext()
            If bqmed.EOF Then bqmed.MoveLast()
            Return True
        End If
        Return False
    End Function
    Public Function getCodeBanqueAg2035(index As Integer) As String
        Return codbqe(index)
    End Function
    Public Function getLibellesBanques() As List(Of String)
        Return mag2035.getLibellesBanques()
    End Function
    ''' <summary>
    ''' Inserts the trimmed name only when no banque row has exactly that name, so existing names
    ''' are not added twice. Uses the shared sqlstr variable.
    ''' </summary>
    Public Sub miseAJourBanque(nomBanque As String)
        Dim nomBanqueNoBlancATraiter As String
        Dim rsbanque As DAO.Recordset

        nomBanqueNoBlancATraiter = Trim(PrepareForSQL(nomBanque))

        sqlstr = "select * from banque where nom = '" & nomBanqueNoBlancATraiter & "'"

        rsbanque = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rsbanque.EOF And rsbanque.BOF Then
            sqlstr = "insert into banque (nom) values ('" & nomBanqueNoBlancATraiter & "')"
            bdd.Execute(sqlstr)
        End If
        rsbanque.Close()
        rsbanque = Nothing
    End Sub
    Public Function conversionDevisePaiement(ByRef montant As Double) As Double
        Return mpaiements.conversiondevisepaiement(montant)
    End Function
    Public Function savfse2035(nofse As Object, ByRef optionsave As Object, regimePat As String, caissePat As String, centrePat As String) As Boolean
        Return mag2035.savfse2035(nofse, optionsave, regimePat, caissePat, centrePat)
    End Function
    Public Function CompteHonorairesParDefautAg7(ByRef base As String) As String
        Return mag2035.CompteHonorairesParDefautAg7(base)
    End Function
    ''' <summary>
    ''' bqmed is opened as a dynaset and left open for the navigation and label functions. It is
    ''' assigned even when the table is empty, in which case False is returned.
    ''' </summary>
    Public Function ouvrirRemiseEnBanque() As Boolean
        sqlstr = "select * from banquemedecin"
        bqmed = bdd.OpenRecordset(sqlstr, (DAO.RecordsetTypeEnum.dbOpenDynaset))

        If bqmed.EOF And bqmed.BOF Then
            Return False
        End If

        Return True
    End Function
    Public Function exportRSP_Ag2035(noRSP As String, reference As String, optionExport As Integer, marquertraités As Boolean) As Integer
        Return mag2035.exportRSP_Ag2035(noRSP, reference, optionExport, marquertraités)
    End Function
    ''' <summary>
    ''' tabsel is read from index 1: i is incremented before the test, so the k-th row matches
    ''' tabsel(k) and tabsel(0) is never read. All marks are committed together; any exception rolls
    ''' back every mark and is rethrown.
    ''' </summary>
    Public Function remettreEnBanqueEnregistrements(ByRef rs As DAO.Recordset, tabsel() As Boolean) As Boolean
        Dim nombreEnvoye As Short = 0

        If rs.BOF And rs.EOF Then Return False
        DAODBEngine_definst.BeginTrans()
        Try
            Dim i As Integer = 0
            rs.MoveFirst()
            Do Until rs.EOF
                i += 1
                If tabsel(i) Then
                    nombreEnvoye += 1
                    rs.Edit()
                    rs.Fields("remisenbanque").Value = "R"
                    rs.Update()
                End If
                rs.MoveNext()
            Loop
            DAODBEngine_definst.CommitTrans()
        Catch
            DAODBEngine_definst.Rollback()
            Throw
        End Try
        ' True only when at least one selected row was marked; with no selection the empty
        ' transaction still commits.
        If nombreEnvoye = 0 Then Return False
        Return True
    End Function
    Public Sub majlienag2035(ByRef lienbanque As Object, ByRef nomimport As Object, ByRef nomfichierlien As Object)
        mag2035.majlienag2035(lienbanque, nomimport, nomfichierlien)
    End Sub
    Public Function ev79exportrsp(identrsp As Integer, exporterdetail As Boolean, exporterreglement As Boolean, ByRef retmsg As String, ByRef nbecritures As Integer) As Boolean
        Return mag2035.ev79exportrsp(identrsp, exporterdetail, exporterreglement, retmsg, nbecritures)
    End Function
    ''' <summary>
    ''' Only the first matching row in nofse order is edited. Clearing typetierspayant drops that
    ''' row from getReglement, whose query requires a non-empty payer type.
    ''' </summary>
    Public Sub validerRetourPaiement(identPaiement As Integer)
        sqlstr = "select * from paiements where "
        sqlstr = sqlstr & "identpaiement=" & Trim(Str(identPaiement)) & " order by nofse"
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rs.BOF And rs.EOF) Then
            rs.Edit()
            rs.Fields("montantpaye").Value = zerorsinull(rs.Fields("montantdu"))
            rs.Fields("typetierspayant").Value = ""
            rs.Update()
        End If

        rs.Close()
        rs = Nothing
    End Sub
    Public Function getReglement(toutPraticien As Boolean, amo As Boolean, amc As Boolean, noFse As String, dateDebut As String, dateFin As String, nomPatient As String, ByRef tropDEnregistrements As Boolean, Optional inverserTri As Boolean = False) As List(Of infosReglement)
        tropDEnregistrements = False
        sqlstr = "select * from paiements where "
        sqlstr += "typetierspayant<>''"
        If Not toutPraticien Then sqlstr = sqlstr & " and identps=" & Trim(Str(identtableprat))
        ' True when exactly one of amo and amc is set: amo alone filters on CPAM, amc alone on
        ' COMP, both or neither add no filter.
        If Not (amo And amc) And Not (Not amo And Not amc) Then
            If amo Then
                sqlstr += " and typetierspayant='CPAM'"
            Else
                sqlstr += " and typetierspayant='COMP'"
            End If
        End If
        If noFse <> "" And IsNumeric(noFse) Then
            ' CDbl then Str turns the text into a number; Str adds a leading space for positive
            ' values, which Trim removes.
            sqlstr = sqlstr & " and nofse=" & Trim(Str(CDbl(noFse)))
        End If
        If dateDebut <> "" And IsDate(dateDebut) Then
            ' Jet date literals between # are read month first, so dates are reformatted to
            ' mm/dd/yyyy.
            sqlstr = sqlstr & " and datefds>=#" & VB6.Format(dateDebut, "mm/dd/yyyy") & "# "
        End If
        If dateFin <> "" And IsDate(dateFin) Then
            sqlstr = sqlstr & " and datefds<=#" & VB6.Format(dateFin, "mm/dd/yyyy") & "#"
        End If
        If nomPatient <> "" Then
            ' The trailing * is the Jet wildcard, so the normalised name matches as a prefix of
            ' either the patient or the payer.
            sqlstr = sqlstr & " and (patient like '" & normalizenomprenom(nomPatient) & "*' or payeur like '" & normalizenomprenom(nomPatient) & "*')"
        End If
        If inverserTri Then
            sqlstr += " order by nofse desc"
        Else
            sqlstr += " order by nofse"
        End If
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Dim infoReglements As New List(Of infosReglement)
        If Not (rs.BOF And rs.EOF) Then
            Do Until rs.EOF
                If infoReglements.Count < 5000 Then 'limite à 5000 paiements 
                    Dim infoReglement As New infosReglement
                    infoReglement.identPaiement = rs.Fields("identpaiement").Value
                    infoReglement.dateActes = VB6.Format(videsinull(rs.Fields("Datevisite")), "dd/mm/yyyy")
                    infoReglement.devise = videsinull(rs.Fields("Devise"))
                    ' Any value other than F, empty included, is shown with the euro sign.
                    If infoReglement.devise <> "F" Then infoReglement.devise = sigleeuro
                    infoReglement.montantDu = VB6.Format(zerorsinull(rs.Fields("Montantdu")), "#######0.00")
                    infoReglement.montantPaye = VB6.Format(zerorsinull(rs.Fields("Montantpaye")), "#######0.00")
                    infoReglement.montantTotal = VB6.Format(zerorsinull(rs.Fields("Montanttotal")), "#######0.00")
                    infoReglement.noFse = VB6.Format(zerosinull(rs.Fields("nofse")), "#####0")
                    infoReglement.typeTiersPayant = videsinull(rs.Fields("typetierspayant"))
                    infoReglement.patient = videsinull(rs.Fields("patient"))
                    infoReglements.Add(infoReglement)
                Else
                    ' On the 5001st row the flag is set and reading stops, so 5000 rows are
                    ' returned.
                    tropDEnregistrements = True
                    Exit Do
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
        Return infoReglements
    End Function
    Public Sub traitemajregroupementsGIE(listSelectionnes As List(Of ligneSelectionnesCSV))
        majcsv.traitemajregroupementsGIE(listSelectionnes)
    End Sub
    Public Sub traiteMAJconventionsGIE(listSelectionnes As List(Of ligneSelectionnesCSV))
        majcsv.traiteMAJconventionsGIE(listSelectionnes)
    End Sub
    ''' <summary>
    ''' totalAttendu is added to, not reset, so the caller must start it at zero. Rows without a
    ''' payer type are skipped. Returns False when the sheet has no paiements rows, leaving the
    ''' total untouched.
    ''' </summary>
    Public Function getMontantTotalAttenduFse(fse As Integer, ByRef totalAttendu As Double) As Boolean
        Dim retour As Boolean = False
        sqlstr = "select * from paiements where nofse =" & fse
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rs.BOF And rs.EOF) Then
            Do Until rs.EOF
                If videsinull(rs.Fields("typetierspayant")) <> "" Then
                    totalAttendu += zerorsinull(rs.Fields("Montantdu"))
                End If
                rs.MoveNext()
            Loop
            retour = True
        End If
        rs.Close()
        rs = Nothing
        Return retour
    End Function
    ''' <summary>
    ''' Adds Montantact plus Montantsup to the AMO total and Mtcomp to the AMC total for every row
    ''' of the given query; both totals accumulate onto the callers' values.
    ''' </summary>
    Public Function getMontantTotalRetourFse(sqlstr As String, ByRef totalAMO As Double, ByRef totalAMC As Double) As Boolean
        Dim retour As Boolean = False
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not (rs.BOF And rs.EOF) Then
            Do Until rs.EOF
                totalAMO += zerorsinull(rs.Fields("Montantact")) + zerorsinull(rs.Fields("Montantsup"))
                totalAMC += zerorsinull(rs.Fields("Mtcomp"))
                rs.MoveNext()
            Loop
            retour = True
        End If
        rs.Close()
        rs = Nothing
        Return retour
    End Function
    Public Function getMontantTotalRetourFseDatePatient(dateFse As String, nomPatient As String, prenomPatient As String, ByRef totalAMO As Double, ByRef totalAMC As Double) As Boolean
        ' dateFse is placed between # unchanged, so the caller must supply a form Jet accepts;
        ' single quotes in names are doubled.
        sqlstr = "select * from retourpaiements where datedessoins=#" & dateFse & "# and nompatient='" & Replace(nomPatient, "'", "''") & "' and prenompatient='" & Replace(prenomPatient, "'", "''") & "'"
        Return getMontantTotalRetourFse(sqlstr, totalAMO, totalAMC)
    End Function
    Public Function getMontantTotalRetourNumFse(fse As Integer, ByRef totalAMO As Double, ByRef totalAMC As Double) As Boolean
        sqlstr = "select * from retourpaiements where fsecreation =" & fse
        Return getMontantTotalRetourFse(sqlstr, totalAMO, totalAMC)
    End Function
    Structure infosReglements
        Dim payeur As String
        Dim banquePayeur As String
        Dim montantPaye As Double
        Dim devise As String
        Dim datePaiement As String
        Dim hp As Boolean
        Dim remisenbanque As String
    End Structure
    ''' <summary>
    ''' Returns Nothing, not an empty list, when the practitioner has no payment that day, so
    ''' callers must check. CDate throws when dateReglement is not a date.
    ''' </summary>
    Public Function getInfosReglements(dateReglement As String) As List(Of infosReglements)
        sqlstr = "select * from paiements where identps=" & Trim(Str(identtableprat))
        sqlstr = sqlstr & " and datepaiement=#" & VB6.Format(CDate(dateReglement), "mm/dd/yyyy") & "#"
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.BOF And rs.EOF Then
            rs.Close()
            Return Nothing
        End If
        Dim infosReglement As New List(Of infosReglements)
        Do Until rs.EOF
            Dim infReg As New infosReglements

            infReg.payeur = videsinull(rs.Fields("Payeur"))
            infReg.banquePayeur = videsinull(rs.Fields("banquePayeur"))
            infReg.montantPaye = zerorsinull(rs.Fields("Montantpaye"))
            If videsinull(rs.Fields("Devise")) = "F" Then
                infReg.devise = videsinull(rs.Fields("Devise"))
            Else
                infReg.devise = sigleeuro
            End If
            infReg.datePaiement = VB6.Format(videsinull(rs.Fields("Datepaiement")), "dd/mm/yyyy")
            ' hp is True only when the field text is exactly 1.
            If videsinull(rs.Fields("hp")) = "1" Then
                infReg.hp = True
            Else
                infReg.hp = False
            End If
            infReg.remisenbanque = videsinull(rs.Fields("remisenbanque"))
            infosReglement.Add(infReg)
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
        Return infosReglement
    End Function
    ''' <summary>
    ''' Reads the current row of rsfse, which must be open and positioned. Each unsigned stored
    ''' block is parsed by GroupeSV; a group of type 1910 replaces the total, so the last such group
    ''' wins, and 0 is returned when none is found.
    ''' </summary>
    Public Function getMontantTotalFacture(noFse As Integer) As Double
        Dim total As Double = 0

        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " & rsfse.Fields("SDES_CODE").Value & " and SFSE_SIGNEE = false order by sfse_code")
        Dim MySSv As New GroupeSV()

        If Not (rs.BOF And rs.EOF) Then rs.MoveFirst()
        While rs.EOF = False
            MySSv.Buffer = rs.Fields("SFSE_SSVBLOC").Value
            Select Case MySSv.TypeDeGroupe
                Case 1910 'montant total
                    total = CDbl(MySSv(1))
                    ' A stored value of 12345 gives 123.45.
                    total = total / 100 'en euro centimes
            End Select

            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        Return total
    End Function

End Module
