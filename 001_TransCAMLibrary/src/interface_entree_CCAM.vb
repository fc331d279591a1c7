' Gives the rest of the program one entry point for CCAM work: saved multi-line entries in
' CCAM_Saisie and CCAM_SaisieLigne, the practitioner's personal and frequent acts in
' CCAM_praticien, and lookups in the SSV tables. SSV lookups follow one sequence: start the input
' zone, optionally add a context group, consult or modify a table, then read result groups by
' index with FISISV_RecupStruct until it stops returning a positive value. Many members forward to
' mdetailCCAM, CCAMmod or mControlesCCAM unchanged. Loading and recalculation write into the
' shared facfse and saisiefse structures. The fields rs_acte_ccam and rs_ccam carry an open,
' positioned recordset from one call to the next.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module interface_entree_CCAM

    ''' <summary>
    ''' Opened by ouvrirBaseCCAM. Among the members here, only estActePersonnel and
    ''' supprimerActePersoCCAMPraticien read through it; the other queries go through CCAM_db. It
    ''' must therefore be opened before either of those two runs.
    ''' </summary>
    Private base_ccam As DAO.Database
    ''' <summary>
    ''' Left open and positioned by estActePersonnel or supprimerActePersoCCAMPraticien.
    ''' miseAJourActeCCAMBase then adds or edits through it, so one of those two must have run first
    ''' for the current practitioner and act.
    ''' </summary>
    Private rs_ccam As DAO.Recordset
    ''' <summary>
    ''' Opened on bdd by rechercheActeCCAMBase and kept open. miseAJourActeCCAMBase and
    ''' supprimerActePersoCCAMPraticien act on whichever row it is positioned on, or add a row when
    ''' it is at EOF.
    ''' </summary>
    Private rs_acte_ccam As DAO.Recordset

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' literal in the DAO SQL built
    ''' below; for example l'acte becomes l''acte. Only quotes are touched.
    ''' </summary>
    Private Function echapperSQL(valeur As String) As String
        Return Replace(valeur, "'", "''")
    End Function

    Public Sub miseAJourManuelleValeurCCAM(code_ccam As String, valeur As String, effet As String)
        mdetailCCAM.miseAJourManuelleValeurCCAM(code_ccam, valeur, effet)
    End Sub

    Public Function annulerModificationDonneeTB(code_ccam) As Boolean
        Return mdetailCCAM.annulerModificationDonneeTB(code_ccam)
    End Function

    ''' <summary>
    ''' Builds an SSVTypTB_Intervenant group holding the two tariff context fields for dateReference
    ''' and adds it to the input zone. It then consults TB11-3 at that date and turns each returned
    ''' group into a code/label pair. Returns Nothing when starting the zone or the consultation
    ''' fails, and an empty list when the consultation succeeds but yields no group.
    ''' </summary>
    Public Function getListeModificateursActe(ByVal dateReference As String) As List(Of infosAssociation)
        Dim res As Integer
        Dim Groupe As GroupeSV
        Dim NoGroupe As Integer
        Dim chaine_buffer As String
        Dim liste As List(Of infosAssociation)
        res = FISISV_SRT_CommencerZoneEntree()
        If (TrapSSVError(res) <> 0) Then
            getListeModificateursActe = Nothing
        Else
            Groupe = New GroupeSV
            With Groupe
                .TypeDeGroupe = SSVTypTB_Intervenant
                .AjouterChamp(contextetarifairePS(dateReference))
                .AjouterChamp(contextetarifaireBS(dateReference))
                res = FISISV_SRT_CompleterZoneEntree(.Buffer, .Taillebuffer)
            End With
            TrapSSVError(res)
            ' CDate must be able to parse dateReference; the date is then sent as an eight-digit
            ' year-month-day string.
            res = FISISV_SRT_ConsulterDonnee("TB11-3", VB6.Format(CDate(dateReference), "yyyymmdd"))
            If (TrapSSVError(res) <> 0) Then
                getListeModificateursActe = Nothing
            Else
                NoGroupe = 0
                liste = New List(Of infosAssociation)
                Do
                    ' FISISV_RecupStruct writes into a preallocated string, so each pass starts
                    ' from a fresh buffer of SSVTAILLEBUFFER spaces.
                    chaine_buffer = New String(" ", SSVTAILLEBUFFER)
                    res = FISISV_RecupStruct(NoGroupe, chaine_buffer, SSVTAILLEBUFFER)
                    If (res > 0) Then
                        ' Assigning Buffer re-reads the group from the returned text. The one
                        ' Groupe object is reused, so Champ(0) and Champ(1) always refer to the
                        ' group just read.
                        Groupe.Buffer = chaine_buffer
                        Dim info As New infosAssociation
                        info.code = Groupe.Champ(0)
                        info.libelle = Groupe.Champ(1)
                        liste.Add(info)
                    End If
                    NoGroupe += 1
                Loop While (res > 0)
                getListeModificateursActe = liste
            End If
        End If
    End Function

    ''' <summary>
    ''' Lists the current practitioner's saved entries (idps = identtableprat) sorted by label, then
    ''' reads each entry's lines to complete activity, phase and amount. Null idliste becomes 0, and
    ''' null codeacte or raccourci become empty strings.
    ''' </summary>
    Public Function getListeSaisieCCAM() As List(Of infosSaisie)
        getListeSaisieCCAM = New List(Of infosSaisie)
        Dim req As String = "select * from CCAM_Saisie where idps = " & identtableprat & " order by libelle"
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset(req)
        Do Until rs.EOF
            Dim info As infosSaisie
            info = New infosSaisie()
            info.id = rs.Fields("id").Value
            info.libelle = rs.Fields("libelle").Value
            info.idliste = zerosinull(rs.Fields("idliste"))
            info.code = videsinull(rs.Fields("codeacte"))
            info.raccourci = videsinull(rs.Fields("raccourci"))
            ' A personal act is an entry of one line: the act's activity and phase are its first
            ' line's, and the entry's amount is what its lines are paid.
            Dim qd As DAO.QueryDef = CCAM_db.CreateQueryDef("", "PARAMETERS pidsaisie Long; SELECT * FROM CCAM_SaisieLigne WHERE idsaisie = [pidsaisie] ORDER BY idligne")
            qd.Parameters("pidsaisie").Value = info.id
            ' The line id is bound as a query parameter instead of being concatenated, and the
            ' lines are read as a read-only snapshot.
            Dim lignes As DAO.Recordset = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not lignes.EOF Then
                info.activite = videsinull(lignes.Fields("activite"))
                info.phase = videsinull(lignes.Fields("phasetraitement"))
            End If
            ' The sum covers every line, with Null amounts counted as 0. For example, lines paid
            ' 20.00 and 5.50 give a montant of 25.50. An entry with no line keeps montant 0 and
            ' leaves activite and phase unset.
            Do Until lignes.EOF
                info.montant += zerosinull(lignes.Fields("montantpaye"))
                lignes.MoveNext()
            Loop
            lignes.Close()
            getListeSaisieCCAM.Add(info)
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Shows the entry's label with No as the default button. On Yes it deletes the lines, then the
    ''' header, and returns True; on No it returns False.
    ''' </summary>
    Public Function supprimerSaisieCCAM(nosaisie As Integer) As Boolean
        Dim req As String = "select * from CCAM_Saisie where id = " & nosaisie
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset(req)
        If Not rs.EOF Then
            If MsgBox("Voulez-vous vraiment supprimer la saisie" & vbCrLf & "'" & rs.Fields("libelle").Value & "' ?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                ' The lines are removed before their header, so no line is left pointing at a
                ' deleted id.
                CCAM_db.Execute("delete from CCAM_SaisieLigne where idsaisie = " & nosaisie)
                CCAM_db.Execute("delete from CCAM_Saisie where id = " & nosaisie)
                rs.Close()
                Return True
            Else
                rs.Close()
                Return False
            End If
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Opens an empty recordset, because no row has id 0, and uses it only to append a header for
    ''' the current practitioner. The returned value is whatever the id field holds right after
    ''' AddNew; callers then pass it as nosaisie to ajouterSaisieLigne.
    ''' </summary>
    Public Function ajouterSaisiePraticien(libelle As String) As Integer
        Dim req As String = "select * from CCAM_Saisie where id = 0"
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset(req)
        rs.AddNew()
        ajouterSaisiePraticien = rs.Fields("id").Value
        rs.Fields("idps").Value = identtableprat
        rs.Fields("libelle").Value = libelle
        rs.Update(1)
        rs.Close()
    End Function

    Public Sub ajouterSaisieLigne(indexLigne As Short, indexPresta As Short, nosaisie As Integer, acte As String)
        Dim req As String = "select * from CCAM_SaisieLigne where id = 0"
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset(req)
        rs.AddNew()
        rs.Fields("idsaisie").Value = nosaisie
        rs.Fields("idligne").Value = indexPresta + 1

        If saisiefse(indexLigne).prestfac(indexPresta) <> 0 Then
            With facfse.prest(saisiefse(indexLigne).prestfac(indexPresta))
                rs.Fields("acte").Value = .presta_Renamed
                rs.Fields("montantpaye").Value = .montantpaye
                ' The four AMO modifier slots 1 to 4 are appended into one string.
                ' miseAJourPrestationSaisiesLigne reads it back one character per position.
                For i As Integer = 1 To 4
                    rs.Fields("modAMO").Value = rs.Fields("modAMO").Value & .modCCAM.modAMO(i)
                Next
                rs.Fields("activite").Value = .activiteCCAM
                rs.Fields("phasetraitement").Value = .phasetraitementCCAM
                rs.Fields("association").Value = .associationCCAM
                rs.Fields("remboursementexceptionnel").Value = .remboursementexceptionnelCCAM
                rs.Fields("supplementcharge").Value = .supplementchargeCCAM
                ' A blank grouping code is stored as Null. On reload, an empty grouping code is
                ' what makes the line a non-CCAM prestation with its own quantity, coefficient and
                ' divisor.
                If Trim(.regroupementCCAM) = "" Then
                    rs.Fields("regroupement").Value = DBNull.Value
                Else
                    rs.Fields("regroupement").Value = Trim(.regroupementCCAM)
                End If
                rs.Fields("prixunitaire").Value = .prixunitaire
                rs.Fields("montantpersonnelpresta").Value = .montantpersonnelpresta
                ' With justification code 3 (the string "3" for CCAM, the number 3 otherwise),
                ' only that code is stored. In every other case six characters are built: the
                ' first is the justification code when flag 0 is set, otherwise "N", and the next
                ' five are "O" or "N". For example, flags True,False,True,False,False,False with
                ' codjustifCCAM "0" give "0NONNN".
                If (.prestaCCAM And .codjustifCCAM = "3") Or (Not .prestaCCAM And .codjustif = 3) Then
                    If .prestaCCAM Then
                        rs.Fields("donneeforcee").Value = .codjustifCCAM
                    Else
                        rs.Fields("donneeforcee").Value = .codjustif
                    End If
                Else
                    For i As Integer = 0 To 5
                        If .donneeforcee(i) Then
                            If i = 0 Then
                                If .prestaCCAM Then
                                    rs.Fields("donneeforcee").Value = .codjustifCCAM
                                Else
                                    rs.Fields("donneeforcee").Value = .codjustif
                                End If
                            Else
                                ' Flags 1 to 5 land at string positions 2 to 6; the reader maps
                                ' position i back to flag i - 1.
                                rs.Fields("donneeforcee").Value = rs.Fields("donneeforcee").Value & "O"
                            End If
                        Else
                            rs.Fields("donneeforcee").Value = rs.Fields("donneeforcee").Value & "N"
                        End If
                    Next
                End If
                rs.Fields("baseremb").Value = .baseremb
                rs.Fields("baserembhorsforfait").Value = .baserembhorsforfait
                rs.Fields("cp").Value = .complementp
                rs.Fields("qd").Value = .qualifdep
                rs.Fields("detaildent").Value = .detaildent
                rs.Fields("rmo").Value = .rmo
                rs.Fields("qte").Value = .quantite
                rs.Fields("coefficient").Value = .coefficient
                rs.Fields("diviseur").Value = .diviseur
                rs.Fields("rembamo").Value = .rembamo
                ' Derived NGAP acts 1 to nbforcageacteNGAP are stored one after another, and the
                ' reader splits the string back one character per entry.
                For i As Integer = 1 To .nbforcageacteNGAP
                    rs.Fields("forcageacteNGAP").Value = rs.Fields("forcageacteNGAP").Value & .forcageacteNGAP(i)
                Next

            End With
        Else
            ' Default line for a code with no billed prestation: activity "1", phase "0", no
            ' forced data, amounts 0, and quantity, coefficient and divisor 1.
            rs.Fields("acte").Value = acte
            rs.Fields("montantpaye").Value = 0

            rs.Fields("modAMO").Value = "    "
            rs.Fields("activite").Value = "1"
            rs.Fields("phasetraitement").Value = "0"
            rs.Fields("association").Value = DBNull.Value
            rs.Fields("remboursementexceptionnel").Value = DBNull.Value
            rs.Fields("supplementcharge").Value = DBNull.Value
            rs.Fields("regroupement").Value = DBNull.Value
            rs.Fields("prixunitaire").Value = 0
            rs.Fields("montantpersonnelpresta").Value = 0
            rs.Fields("donneeforcee").Value = "NNNNNN"
            rs.Fields("baseremb").Value = 0
            rs.Fields("baserembhorsforfait").Value = 0
            rs.Fields("cp").Value = ""
            rs.Fields("qd").Value = ""
            rs.Fields("detaildent").Value = ""
            rs.Fields("rmo").Value = ""
            rs.Fields("qte").Value = 1
            rs.Fields("coefficient").Value = 1
            rs.Fields("diviseur").Value = 1
            rs.Fields("rembamo").Value = 0
            rs.Fields("forcageacteNGAP").Value = ""

        End If

        rs.Update(1)
        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Joins the rebuilt text of each line, in idligne order, with "+": two lines give "A+B", and
    ''' an entry with no line gives "".
    ''' </summary>
    Public Function getTexteSaisie(nosaisie As Integer) As String
        Dim req As String = "select * from CCAM_SaisieLigne where idsaisie = " & nosaisie & " order by idligne"
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset(req)
        getTexteSaisie = ""
        Do Until rs.EOF
            If Len(getTexteSaisie) > 0 Then getTexteSaisie &= "+"
            getTexteSaisie &= ReconstituerActe(rs)
            rs.MoveNext()
        Loop
        rs.Close()

    End Function

    ''' <summary>
    ''' Loads saved entry nosaisie into invoice line ligne. For each saved line it takes the first
    ''' free slot of facfse.prest, meaning the first slot from 1 to SSVMAXPRESTA whose
    ''' presta_Renamed is empty. It records that slot in saisiefse(ligne).prestfac, counting from 0,
    ''' fills the slot from the row, and extends the "+"-joined text. After the loop it resets the
    ''' line's header fields and copies the ALD and place-of-care values from facfse.ident.
    ''' </summary>
    Public Sub miseAJourPrestationSaisiesLigne(nosaisie As Integer, ligne As Short, enAME As Boolean)
        Dim req As String
        Dim indexPrest As Short
        Dim prestasaisie As String = ""
        Dim indexLignePresta As Short = 0
        Dim ssvBlocVide As New SSVBloc
        Dim i As Integer
        Dim j As Integer

        req = "select * from CCAM_SaisieLigne where idsaisie = " & nosaisie & " order by idligne"
        rs = CCAM_db.OpenRecordset(req)

        Do Until rs.EOF
            If Len(prestasaisie) > 0 Then prestasaisie &= "+"
            prestasaisie &= ReconstituerActe(rs)

            ' Recherche du N° de la prochaine ligne libre dans le tableau des prestations
            indexPrest = 0
            For i = 1 To SSVMAXPRESTA
                If facfse.prest(i).presta_Renamed = "" Then
                    indexPrest = i
                    Exit For
                End If
            Next
            ' When every slot is taken, the message is shown and the sub exits. Slots filled for
            ' earlier lines stay in facfse, while prestasaisie and the header fields of
            ' saisiefse(ligne) are left as they were.
            If indexPrest = 0 Then
                MsgBox("Nombre maximum de prestations atteint (" & VB6.Format(SSVMAXPRESTA, "##0") & ") pour une feuille de soins ... La saisie est ignorée.")
                rs.Close()
                Exit Sub
            End If

            ' prestfac is indexed from 0 while facfse.prest slots start at 1; a stored 0 therefore
            ' means "no prestation", which is what ajouterSaisieLigne tests.
            saisiefse(ligne).prestfac(indexLignePresta) = indexPrest

            ' Renseignement de la prestation récepteur et modificateur à partir de la CCAM
            With facfse.prest(indexPrest)
                .presta_Renamed = videsinull(rs.Fields("acte"))
                .complementp = videsinull(rs.Fields("cp"))
                .prixunitaire = rs.Fields("prixunitaire").Value
                .qualifdep = videsinull(rs.Fields("qd"))
                .naturemajo = ""
                .montantpaye = rs.Fields("montantpaye").Value
                ' Reimbursement rate and both justification codes are reset here, because decoding
                ' donneeforcee below only sets them when a code is present.
                .tauxremb = 0
                .codjustif = 0
                .codjustifCCAM = "0"
                .baseremb = rs.Fields("baseremb").Value
                .rembamo = 0
                .rembcomp = 0
                .rembcompforce = False
                .denombrement = 0
                .rmo = videsinull(rs.Fields("rmo"))
                .ep = ""
                .datep = ""
                .actedetail = ""
                .detaildent = videsinull(rs.Fields("detaildent"))
                .denombrement = 1
                ' An empty grouping code marks a non-CCAM line, whose quantity, coefficient and
                ' divisor come from the row (1 when Null). A CCAM act instead gets all three
                ' forced to 1.
                If Trim(videsinull(rs.Fields("regroupement"))) = "" Then
                    .prestaCCAM = False
                    .quantite = IIf(IsDBNull(rs.Fields("qte").Value), 1, rs.Fields("qte").Value)
                    .coefficient = IIf(IsDBNull(rs.Fields("coefficient").Value), 1, rs.Fields("coefficient").Value)
                    .diviseur = IIf(IsDBNull(rs.Fields("diviseur").Value), 1, rs.Fields("diviseur").Value)
                Else
                    .prestaCCAM = True
                    .quantite = 1
                    .coefficient = 1
                    .diviseur = 1
                End If
                .extensionCCAM = ""
                .activiteCCAM = videsinull(rs.Fields("activite"))
                .phasetraitementCCAM = videsinull(rs.Fields("phasetraitement"))
                .associationCCAM = videsinull(rs.Fields("association"))
                .remboursementexceptionnelCCAM = videsinull(rs.Fields("remboursementexceptionnel"))
                .supplementchargeCCAM = videsinull(rs.Fields("supplementcharge"))
                .DonneesCCAM = ""
                .regroupementCCAM = videsinull(rs.Fields("regroupement"))
                ' Mid returns "" beyond the string's end, so a modAMO shorter than four characters
                ' leaves the missing modifiers empty.
                For j = 1 To 4
                    .modCCAM.modAMO(j) = Mid(videsinull(rs.Fields("modAMO")), j, 1)
                Next
                CC13(saisiefse(ligne).datesaisie, .modCCAM, 4)
                .baserembthAMO = 0
                .baserembhorsforfait = rs.Fields("baserembhorsforfait").Value
                .montantpersonnelpresta = rs.Fields("montantpersonnelpresta").Value
                .topexofacture = ""
                .nbforcageCCAM = 0
                ' Each forcing list is shrunk to its unused index 0 with a count of 0, because
                ' entries are kept from index 1 upward.
                ReDim .forcageCCAM(0)
                .nbforcageAMO = 0
                ReDim .forcageAMO(0)
                .nbforcageAMC = 0
                ReDim .forcageAMC(0)
                .nbforcageacteNGAP = 0
                ReDim .forcageacteNGAP(0)
                .FormuleSTSacte = ssvBlocVide
                .DescFormuleSTSacte = ssvBlocVide
                .LibFormuleSTSacte = ssvBlocVide
                .nbChoixFormuleSTSacte = 0
                ReDim .ChoixFormuleSTSacte(0)
                ' Decodes the string built by ajouterSaisieLigne. Position 1 "N" clears flag 0,
                ' and "O" sets it. Any other character is a justification code: it sets flag 0, or
                ' clears it if the code is 3, and is stored in codjustifCCAM or codjustif. A CCAM
                ' code "0" gives a rate of 70, any other code 100. For example, "3" yields code 3
                ' with all flags False, because positions 2 to 6 are empty.
                For i = 1 To 6
                    If i = 1 Then
                        If Mid(videsinull(rs.Fields("donneeforcee")), 1, 1) = "N" Then
                            .donneeforcee(0) = False
                        Else
                            .donneeforcee(0) = True
                            If Mid(videsinull(rs.Fields("donneeforcee")), 1, 1) <> "O" Then
                                If .prestaCCAM Then
                                    .codjustifCCAM = Mid(videsinull(rs.Fields("donneeforcee")), 1, 1)
                                    If .codjustifCCAM = "3" Then .donneeforcee(0) = False
                                    Select Case .codjustifCCAM
                                        Case "0"
                                            .tauxremb = 70
                                        Case "9"
                                            .tauxremb = 100
                                        Case Else
                                            .tauxremb = 100
                                    End Select
                                Else
                                    .codjustif = Mid(videsinull(rs.Fields("donneeforcee")), 1, 1)
                                    If .codjustif = 3 Then .donneeforcee(0) = False
                                End If
                            End If
                        End If
                    Else
                        .donneeforcee(i - 1) = IIf(Mid(videsinull(rs.Fields("donneeforcee")), i, 1) = "O", True, False)
                    End If
                Next

                .mtm = 0
                .rembamo = NullDonneZero(rs.Fields("rembamo"))

                ' Récupération des actes dérivés pour facturation AMG
                .nbforcageacteNGAP = 0
                ReDim .forcageacteNGAP(0)
                ' j now holds the length of the stored NGAP string; each of its characters becomes
                ' one derived act, numbered from 1.
                j = Len(videsinull(rs.Fields("forcageacteNGAP")))
                For i = 1 To j
                    .nbforcageacteNGAP = .nbforcageacteNGAP + 1
                    ReDim Preserve .forcageacteNGAP(.nbforcageacteNGAP)
                    .forcageacteNGAP(.nbforcageacteNGAP) = Mid(rs.Fields("forcageacteNGAP").Value, i, 1)
                Next
                ' Both branches set qualifdep to "N" under AME; they differ in which code is
                ' tested for dental care: the prestation code for a non-CCAM line, the grouping
                ' code for a CCAM act. soinsdentaires is only ever set to True here, never reset.
                If Not .prestaCCAM Then
                    ' Cas d'un soin régie 3
                    If enAME Then .qualifdep = "N"
                    If estsoinsdentaires(.presta_Renamed) Then soinsdentaires = True
                Else
                    '  Cas d'un acte dans le cas d'une saisie sans mode de facturation
                    If enAME Then .qualifdep = "N"
                    If estsoinsdentaires(.regroupementCCAM) Then soinsdentaires = True
                End If
            End With
            indexLignePresta = indexLignePresta + 1
            rs.MoveNext()
        Loop
        rs.Close()

        ' Runs only after every saved line has found a slot. The line's text becomes the joined
        ' prestasaisie, and the per-line fees, prescriber, executant and prevention data are
        ' cleared so that the invoice-level values apply.
        With saisiefse(ligne)
            .prestasaisie = prestasaisie
            .complementp = ""
            .ordo = ""
            .prescri = ""
            .mthono = ""
            .depass = ""
            .fraisid = ""
            .fraisikn = ""
            .fraisikm = ""
            .totaldu = ""
            .appasaisi = 0
            .wald = ""
            .couvertureligne.ald = ""
            .couvertureligne.situation = ""
            .executantligne.numident = ""
            .executantligne.cleident = ""
            .executantligne.specia = ""
            .executantligne.zonetarif = ""
            .executantligne.condexer = ""
            .executantligne.codeconv = ""
            .lieuexercice = ""
            .identreseau = ""
            .wlieuexec = 0
            .preventioncommune = False
            .cpreventionc = ""
            .ald = facfse.ident.aldfse
            .lieuexec = facfse.ident.lieuexecfse
        End With
    End Sub

    ''' <summary>
    ''' Consults TB13-1 at dateReference without adding a context group. Result groups arrive as a
    ''' grouping-code group, optionally followed by SSVTypTB_Modifications groups that belong to it.
    ''' Each code is therefore emitted only when the next code group starts, or after the loop for
    ''' the last one. Returns Nothing when the zone cannot be started or the consultation fails.
    ''' </summary>
    Public Function getListeCodesRegroupement(dateReference As String) As List(Of infosCodeRegroupement)
        Dim Groupe As New GroupeSV
        Dim NoGroupe As Integer
        Dim ReponseSSV As String
        Dim res As Integer
        Dim codeRegroupement As String = ""
        Dim libelle As String = ""
        Dim modif As Boolean = False
        Dim datemodif As String = ""
        Dim liste As List(Of infosCodeRegroupement)

        ' Préparation de la zone d'entree SSV avec les champ de contexte
        res = FISISV_SRT_CommencerZoneEntree()
        If (TrapSSVError(res) <> 0) Then
            getListeCodesRegroupement = Nothing
            Exit Function
        End If

        ' Consultation de la TB
        res = FISISV_SRT_ConsulterDonnee("TB13-1", VB6.Format(dateReference, "yyyymmdd"))
        If (TrapSSVError(res) <> 0) Then
            getListeCodesRegroupement = Nothing
            Exit Function
        End If

        ' Lecture du resultat
        NoGroupe = 0
        codeRegroupement = ""
        liste = New List(Of infosCodeRegroupement)
        Do
            ReponseSSV = New String(" ", SSVTAILLEBUFFER)
            res = FISISV_RecupStruct(NoGroupe, ReponseSSV, SSVTAILLEBUFFER)
            If (res > 0) Then
                Groupe.Buffer = ReponseSSV
                Select Case Groupe.TypeDeGroupe
                    Case SSVTypTB_CodeRegroupementActeCCAM
                        ' Flushes the pending code with its label and modification state, then
                        ' starts a new pending code with modif cleared.
                        If Len(codeRegroupement) > 0 Then
                            Dim info As infosCodeRegroupement
                            info = New infosCodeRegroupement()
                            info.code = codeRegroupement
                            info.lib_Renamed = libelle
                            info.modif = modif
                            info.datemodif = datemodif
                            liste.Add(info)
                        End If
                        codeRegroupement = Groupe.Champ(0)
                        libelle = Groupe.Champ(1)
                        modif = False
                        datemodif = ""
                    Case SSVTypTB_Modifications
                        modif = True
                        ' Reorders the field's first eight characters from YYYYMMDD into
                        ' DD/MM/YYYY.
                        datemodif = Mid(Groupe.Champ(0), 7, 2) & "/" & Mid(Groupe.Champ(0), 5, 2) & "/" & Left(Groupe.Champ(0), 4)
                End Select
            End If
            NoGroupe += 1
        Loop While (res > 0)
        ' Emits the last pending code; when no code group was returned the list stays empty.
        If Len(codeRegroupement) > 0 Then
            Dim info As infosCodeRegroupement
            info = New infosCodeRegroupement()
            info.code = codeRegroupement
            info.lib_Renamed = libelle
            info.modif = modif
            info.datemodif = datemodif
            liste.Add(info)
        End If
        Return liste
    End Function


    ''' <summary>
    ''' Same sequence as getListeModificateursActe but consults TB02-2. SupprimerChamps empties the
    ''' new group before the two tariff context fields are added. Returns Nothing when starting the
    ''' zone or the consultation fails.
    ''' </summary>
    Public Function getListeAssociationsActeContexte(ByVal dateReference As String) As List(Of infosAssociation)
        Dim res As Integer
        Dim Groupe As New GroupeSV
        Dim NoGroupe As Integer
        Dim chaine_buffer As String
        Dim liste As List(Of infosAssociation)

        res = FISISV_SRT_CommencerZoneEntree()
        If (TrapSSVError(res) <> 0) Then
            getListeAssociationsActeContexte = Nothing
        Else
            Groupe.SupprimerChamps()
            With Groupe
                .TypeDeGroupe = SSVTypTB_Intervenant
                .AjouterChamp(contextetarifairePS(dateReference))
                .AjouterChamp(contextetarifaireBS(dateReference))
                res = FISISV_SRT_CompleterZoneEntree(.Buffer, .Taillebuffer)
            End With
            res = FISISV_SRT_ConsulterDonnee("TB02-2", VB6.Format(CDate(dateReference), "yyyymmdd"))
            If (TrapSSVError(res) <> 0) Then
                getListeAssociationsActeContexte = Nothing
            Else
                NoGroupe = 0
                liste = New List(Of infosAssociation)
                Do
                    chaine_buffer = New String(" ", SSVTAILLEBUFFER)
                    res = FISISV_RecupStruct(NoGroupe, chaine_buffer, SSVTAILLEBUFFER)
                    If (res > 0) Then
                        Groupe.Buffer = chaine_buffer
                        Dim info As New infosAssociation
                        info.code = Groupe.Champ(0)
                        info.libelle = Groupe.Champ(1)
                        liste.Add(info)
                    End If
                    NoGroupe += 1
                Loop While (res > 0)
                getListeAssociationsActeContexte = liste
            End If
        End If
    End Function

    Public Function getCompatibiliteActe(code As String, dateReference As String, ByRef erreur As Boolean) As Boolean
        Return mdetailCCAM.getCompatibiliteActe(code, dateReference, erreur)
    End Function

    Public Function estJourFerie(dateReference As String, ByRef erreur As Boolean) As Boolean
        Return mdetailCCAM.estJourFerie(dateReference, erreur)
    End Function

    ''' <summary>
    ''' Builds a two-field grouping-code group (code, label), starts the input zone, adds the group,
    ''' and then modifies TB13-1 from dateEffet. Each step runs only when TrapSSVError reported 0
    ''' for the step before, and the caller learns of a failure only through TrapSSVError.
    ''' </summary>
    Public Sub modifierCodeRegroupement(codeRegroupement As String, libelle As String, dateEffet As String)
        Dim res As Integer
        Dim Groupe As New GroupeSV

        With Groupe
            .TypeDeGroupe = SSVTypTB_CodeRegroupementActeCCAM
            .NombreDeChamps = 2
            .Champ(0) = codeRegroupement
            .Champ(1) = libelle
        End With

        ' Préparation de la zone d'entree SSV avec les champ de contexte
        res = FISISV_SRT_CommencerZoneEntree()
        If (TrapSSVError(res) = 0) Then

            ' Complétude de la zone de saisie avec le groupe
            With Groupe
                res = FISISV_SRT_CompleterZoneEntree(.Buffer, .Taillebuffer)
            End With
            If (TrapSSVError(res) = 0) Then

                ' Modification de la TB
                res = FISISV_SRT_ModifierDonnee("TB13-1", VB6.Format(CDate(dateEffet), "yyyymmdd"))
                TrapSSVError(res)
            End If
        End If

    End Sub

    Public Function getListeAssociationsActe(ByVal dateReference As String) As List(Of infosAssociation)
        Return mdetailCCAM.getListeAssociationsActe(dateReference)
    End Function

    Public Function getValeurCCAM_Recherche(codeccam As String, dateReference As String, ByRef erreur As Boolean, ByRef valeur As String, ByRef multilignes As Boolean, ByRef modifieele As String) As String
        Return mdetailCCAM.getValeurCCAM(codeccam, dateReference, erreur, valeur, multilignes, modifieele)
    End Function

    ''' <summary>
    ''' Uses date_de_reference_AMO as the date and discards the error flag, value, multi-line flag
    ''' and modification text, returning only the function's own result.
    ''' </summary>
    Public Function getValeurCCAM(codeccam As String) As String
        Dim valeur As String = ""
        Dim erreur As Boolean = False
        Dim multilignes As Boolean = False
        Dim modifieele As String = ""
        Return mdetailCCAM.getValeurCCAM(codeccam, date_de_reference_AMO, erreur, valeur, multilignes, modifieele)
    End Function

    Public Function getNbPhasesDeTraitement(dateReference As String) As Integer
        Return mdetailCCAM.getNbPhasesDeTraitement(dateReference)
    End Function

    Public Sub setTypeModificateurs(codeModificateur As String)
        mdetailCCAM.setTypeModificateurs(codeModificateur)
    End Sub

    Public Sub setTypeAssociations(codeAssociation As String)
        mdetailCCAM.setTypeAssociations(codeAssociation)
    End Sub

    Public Sub setDonneesGenerales(caisse As String, dateReference As Date)
        mdetailCCAM.setDonneesGenerales(caisse, dateReference)
    End Sub

    Public Sub setDonneesActe(codeActe As String, activite As String, phase As String)
        mdetailCCAM.setDonneesActe(codeActe, activite, phase)
    End Sub

    ''' <summary>
    ''' Forwards the prestation's code, activity and treatment phase to setDonneesActe.
    ''' </summary>
    Public Sub setDonneesActePrestation(presta As prestation_facturee)
        setDonneesActe(presta.presta_Renamed, presta.activiteCCAM, presta.phasetraitementCCAM)
    End Sub


    Public Function annulerModificationDonnee(code_ccam) As Boolean
        Return mdetailCCAM.annulerModificationDonnee(code_ccam)
    End Function

    Public Function initialiserCCAM() As Boolean
        Return CCAMmod.initialiserCCAM()
    End Function

    Public Sub indexerCCAM(bAvecFenetreReindex As Boolean, Optional forcerReindex As Boolean = False)
        CCAMmod.CCAM_Indexation(forcerReindex, bAvecFenetreReindex)
    End Sub

    ''' <summary>
    ''' Looks for the practitioner's row with the same code, amount (formatted by Mt2SQl), activity
    ''' and phase. When none exists it inserts one as a personal act with frequency 0. Otherwise it
    ''' updates the labels and marks the row personal, keeping its amount and frequency. The long
    ''' label is trimmed only on insert.
    ''' </summary>
    Public Sub majActeReferenciel(sel As CCAM_ActeSelect)
        Dim rs As DAO.Recordset
        rs = CCAM_db.OpenRecordset("select * from ccam_praticien " &
                                   " where idps = " & identtableprat &
                                   " and code_acte = '" & echapperSQL(sel.code) & "'" &
                                   " and montant = " & CCAMmod.Mt2SQl(sel.montant) &
                                   " and activite = '" & echapperSQL(sel.activite) & "'" &
                                   " and phase = '" & echapperSQL(sel.phase) & "'")
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("idps").Value = identtableprat
            rs.Fields("code_acte").Value = sel.code
            rs.Fields("activite").Value = sel.activite
            rs.Fields("phase").Value = sel.phase
            rs.Fields("libelle").Value = sel.libelle
            rs.Fields("libelle_long").Value = Trim(sel.libellelong)
            rs.Fields("montant").Value = sel.montant
            rs.Fields("acteperso").Value = True
            rs.Fields("frequence").Value = 0
            rs.Update()
        Else
            rs.Edit()
            rs.Fields("libelle").Value = sel.libelle
            rs.Fields("libelle_long").Value = sel.libellelong
            rs.Fields("acteperso").Value = True
            rs.Update()
        End If
        rs.Close()
    End Sub

    ''' <summary>
    ''' Fonction appelée après d'éventuelles manipulations du SSV pour vérfifier sa présence et remonter des informations le concernant.
    ''' </summary>
    ''' <param name="dossierCCAM"></param>
    ''' <returns> Retourne le numéro de version du SSV sinon 0 </returns>
    Public Function verifierCCAM(ByRef dossierCCAM As String) As Integer
        ' Does any work only while gestionCCAM is True. A nonzero version sets gestionCCAM to
        ' False, so later calls return 0 until something sets the flag again. dossierCCAM stays ""
        ' whenever 0 is returned.
        dossierCCAM = ""
        If gestionCCAM Then
            Dim version As Integer = FISISV_SRT_LireVersion()
            If version <> 0 Then
                Dim strRepertoire As String = New String(" ", 255)
                Dim long2 As Integer = GetPrivateProfileString("SRT", "RepertoireTable", _
                                       "C:\Program Files\sesam\srt", strRepertoire, _
                                       255, sesamini)
                ' GetPrivateProfileString returns the number of characters it copied, so Left
                ' keeps only the value and drops the space padding; the default path is used when
                ' sesamini has no RepertoireTable entry.
                dossierCCAM = Left$(strRepertoire, long2)
                gestionCCAM = False
                verifierCCAM = version
            Else
                verifierCCAM = 0
            End If
        Else
            verifierCCAM = 0
        End If
    End Function

    ''' <summary>
    ''' Lance les recalculs d'une feuille import ou sauvegardée.
    ''' </summary>
    ''' <param name="indexW"></param>
    ''' <param name="debut_recalcul"></param>
    ''' <param name="fin_recalcul"></param>
    ''' <param name="baseRemb"></param>
    Public Sub recalculWork(indexW As Integer, debut_recalcul As Short, fin_recalcul As Short, baseRemb As String, dateRecalcul As Date)
        'Récupération des points entiers
        For i As Integer = debut_recalcul To fin_recalcul
            CalculMontantPrestation(situcps(situec).Fields(12), i, dateRecalcul)
            Call CalculBaseTauxRembW_140_CCAM(i, dateRecalcul)
        Next i
        ' The Else branch clears flag 2 when baseRemb is not numeric or the flag was not set; a
        ' numeric base for an act missing at the date changes nothing.
        If IsNumeric(baseRemb) And facfse.wprestCCAM(indexW).wdonneeforcee(2) = True Then
            If CCAM_ActeExiste(dateRecalcul, facfse.wprestCCAM(indexW).wacteCCAM) Then
                facfse.wprestCCAM(indexW).wbaseremb = MontantPoint2Virgule(baseRemb)
            End If
        Else
            facfse.wprestCCAM(indexW).wdonneeforcee(2) = False
        End If
        Call CalculBaseTauxRembW_140_CCAM(indexW, dateRecalcul)
        'Total des lignes
        For i As Integer = debut_recalcul To fin_recalcul
            ' With neither flag 1 nor flag 2 forced, the amount paid follows the base. With a flag
            ' forced, a lower payment pulls the base down unless qualifdep is "G". For example,
            ' paid 20 against base 25 leaves a base of 20.
            If facfse.wprestCCAM(i).wdonneeforcee(1) = False And facfse.wprestCCAM(i).wdonneeforcee(2) = False Then
                facfse.wprestCCAM(i).wmontantpaye = facfse.wprestCCAM(i).wbaseremb
            Else
                If facfse.wprestCCAM(i).wmontantpaye < facfse.wprestCCAM(i).wbaseremb Then
                    If Not facfse.wprestCCAM(i).wqualifdep = "G" Then facfse.wprestCCAM(i).wbaseremb = facfse.wprestCCAM(i).wmontantpaye
                End If
            End If
        Next
        Call InitTableauControlesDansWork(indexW, True)
    End Sub


    ''' <summary>
    ''' Procedure de controle de la validite de la donnee BC1.
    ''' Calcul le montant de la prestation en cours
    ''' donneeforcee(1)=1 pas de controle.
    ''' </summary>
    ''' <returns></returns>
    Public Function CalculMontantPrestation(ByRef codeconvention As String, ByRef ligneWork As Int32, ByRef d As Date) As Boolean
        Return BC1_LigneWork(codeconvention, ligneWork, d)
    End Function

    ''' <summary>
    ''' Fonction de CCAM — Vérification de l’appartenance de l’acte au référentiel
    ''' et contrôle de sa validité au regard de la Convention applicable par
    ''' l’opérateur.
    ''' </summary>
    ''' <param name="DateReference"> Date de référence pour la recherche </param>
    ''' <param name="acte"> Code de l’acte dont il faut vérifier la présence </param>
    ''' <returns> La fonction renvoie 0 en cas d’erreur. Cela signifie qu’aucun ‘’
    ''' identifiant’’ n’a été trouvé pour l’acte dans la base de données CCAM,
    ''' ou que cet acte « n’existe pas » à la date de référence, ou qu’il n’est
    ''' plus remboursable. En cas de succès, la fonction renvoie 1 ou 2 selon la
    ''' valeur du champ remboursement de la TB-02.
    ''' </returns>
    Public Function CCAM_ActeAdmisAuRemboursement(ByRef DateReference As Object, ByRef acte As String) As Short
        Return CC11(DateReference, acte)
    End Function


    ''' <summary>
    '''Fonction de CCAM — Recherche des activités compatibles avec l’acte dont
    '''le code est fourni en entrée.
    ''' Cette fonction est réservée aux logiciels des Médecins.
    ''' </summary>
    ''' <param name="DateReference">Date de référence pour la recherche</param>
    ''' <param name="CodeActe">Code de l'acte dont il faut vérifier la présence</param>
    ''' <param name="codeactivite">Code de l'activité par défaut ("1" si à blanc ou absente)</param>
    ''' <param name="libelle">Libellé de l'activité par défaut (laisser vide pour une recherche automatique)</param>
    ''' <returns>La fonction renvoie 0 si aucun code n’a été trouvé pour
    ''' l’acte.Les codes activités compatibles avec l’acte sont placés à la
    ''' suite de l’acte passé en argument en les séparant par une virgule;
    ''' sachant que le code activité par défaut (ou « 1 » par défaut) est le
    ''' premier code de la liste</returns>
    ''' <example/>
    Public Function CCAM_ActeActivitesApplicables(ByRef DateReference As String, ByRef CodeActe As String, ByRef codeactivite As String, ByRef libelle As String) As Boolean
        Return RC1(DateReference, CodeActe, codeactivite, libelle)
    End Function


    ''' <summary>
    ''' Fonction de CCAM — Recherche des spécialités compatibles avec l’acte dont
    ''' le code est fourni en argument.
    ''' </summary>
    ''' <param name="DateReference">Date de référence pour la recherche des Actes et des Activités</param>
    ''' <param name="specialite">Blanc ou code spécialité Médecins.</param>
    ''' <param name="acte">Code de l’acte (7 caractères)</param>
    ''' <param name="activite">Code de l’activité associée à l’acte (0 à 4)</param>
    Public Function CCAM_acteCompatibleAvecSpecialite(ByVal DateReference As Object, specialite As String, acte As String, activite As String) As Boolean
        Return RC5(DateReference, specialite, acte, activite)
    End Function

    ''' <summary>
    ''' Fonction de CCAM — Vérifie que l’acte est soumis à Entente préalable
    ''' avant sa réalisation.
    ''' </summary>
    ''' <param name="DateReference">Date de référence</param>
    ''' <param name="acte">Code de l’acte (7 caractères)</param>
    ''' EP (champ réponse) = N ou O
    Public Function CCAM_acteSoumisAEntentePrealable(DateReference As Date, acte As String) As Boolean
        Return RC7(DateReference, acte)
    End Function

    ''' <summary>
    ''' Permet de savoir si un acte est valide à la date de référence.
    ''' Test ajouté par lecture de la TB02-1 : Ajouter un control si result TB02 : Acte abrogé : 9394
    ''' </summary>
    ''' <param name="DateReference">La date de référence</param>
    ''' <param name="acte">L'acte à controler</param>
    '''<returns>TRUE  = L'acte est valide;
    '''              FALSE = L'acte n' existe pas à la date de référence .</returns>
    Public Function CCAM_ActeExiste(DateReference As Date, acte As String) As Boolean
        Return CCAMmod.CCAM_ActeExiste(DateReference, acte)
    End Function

    ''' <summary>
    ''' Fonction de CCAM — Vérifie que l’acte est déclaré inconnu par le
    ''' référentiel mais apparaît néanmoins valide pour l’opérateur.
    ''' </summary>
    ''' <param name="DateReference">Date de référence</param>
    ''' <param name="acte">Code de l’acte (7 caractères)</param>
    ''' <returns>La fonction renvoie CC8 =  si l’acte est inconnu par le
    ''' référentiel ou n’apparaît pas présent. Elle renvoie CC8 = 9394 si l’acte
    ''' est connu par le référentiel mais n’est pas autorisé en remboursement à
    ''' la date voulue.</returns>
    Public Function CCAM_CodeValide(DateReference As Date, acte As String) As Object
        Return CC8(DateReference, acte)
    End Function

    ''' <summary>
    ''' Fonction de CCAM — Indique si l’acte fourni en argument est un acte hors
    ''' référentiel.
    ''' </summary>
    ''' <param name="acte">N° d’acte hors référentiel</param>
    ''' <returns>Renvoie True si c'est un acte hors référentiel </returns>
    Public Function CCAM_ActeExisteHorsReferentiel(ByRef acte As String) As Boolean
        Return CCAMmod.CCAM_ActeExisteHorsReferentiel(acte)
    End Function

    ''' <summary>
    ''' Retourne si deux modificateurs sont compatibles à la date données.
    ''' </summary>
    ''' <param name="mod1">Code modificateur 1</param>
    ''' <param name="mod2">Code modificateur 2</param>
    ''' <param name="pDateRef">Date de référence</param>
    ''' <returns>TRUE  = les modificateurs sont compatibles; 
    '''          FALSE = les modificateurs ne sont pas compatibles</returns>
    Public Function CCAM_ModificateursCompatibles(mod1 As String, mod2 As String, pDateRef As Date) As Boolean
        Return CCAMmod.CCAM_ModificateursCompatibles(mod1, mod2, pDateRef)
    End Function

    ''' <summary>
    ''' Retourne le code regroupement d'un acte à la date de référence.
    ''' </summary>
    ''' <param name="pActe">N° CCAM de l'acte</param>
    ''' <param name="activite">N° activité</param>
    ''' <param name="pDateRef">Date de référence</param>
    ''' <returns></returns>
    Public Function CCAM_RecupCodeRegroupement(ByRef pActe As String, ByRef activite As String, ByRef pDateRef As Date) As String
        Return CCAMmod.CCAM_RecupCodeRegroupement(pActe, activite, pDateRef)
    End Function

    ''' <summary>
    ''' Remonte le libellé à la dare de référence de l'acte.
    ''' </summary>
    ''' <param name="libLong">TRUE = remonte libellé long 
    '''                        FALSE = remonte le libellé simple</param>
    ''' <param name="acte">Code CCAM de l'acte</param>
    ''' <returns>Libellé de l'acte à la date de référence</returns>
    Public Function CCAM_RecupLibelle(ByRef libLong As Boolean, ByRef acte As String) As String
        Return CCAMmod.CCAM_RecupLibelle(libLong, acte)
    End Function

    ''' <summary>
    ''' Remonte le montant de l'acte en fonction de l'activité et de la phase.
    ''' </summary>
    ''' <param name="acte">String : n° CCAM de l'acte (7 caractères)</param>
    ''' <param name="activite">String : n° de sous activité (1 caractère)</param>
    ''' <param name="phase">String : n° de phase de traitement (1 caractère)</param>
    ''' <param name="pDateRef">Date : date de référence de recherche du montant</param>
    ''' <returns>Montant de l'acte</returns>
    Public Function CCAM_RecupMontant(acte As String, activite As String, phase As String, pDateRef As Date, ByRef outActeModifie As Boolean) As Decimal
        Return CCAMmod.CCAM_RecupMontant(acte, activite, phase, pDateRef, outActeModifie)
    End Function

    Public Sub CCAM_AffichageVersionReferentiel()
        CCAMmod.CCAM_AffichageVersionReferentiel()
    End Sub

    ''' <summary>
    ''' Retourne le code d'une specialite a partir d'un combo (EX : D:1 donne D)
    ''' </summary>
    ''' <param name="p"></param>
    ''' <returns></returns>
    Public Function CCAM_RenvoyerCodeCombo(ByRef p As String) As String
        Return CCAMmod.CCAM_RenvoyerCodeCombo(p)
    End Function

    ''' <summary>
    ''' Chargement de la décomposition SSV du praticien courant depuis la tablepraticiencourant vers la variable GROUPEActuel.
    ''' </summary>
    ''' <param name="specialite"></param>
    Public Sub initialiserPraticienCourantCCAM(ByRef specialite As String)
        ' The practitioner is stored only when loading from the practitioner table succeeded;
        ' otherwise the current state is left untouched.
        Dim Infos As CCAM_InfosPraticien = New CCAM_InfosPraticien()
        If CCAM_ChargerPraticienCourantDeTablePraticien(specialite, Infos) Then
            Call CCAM_StockerPraticien(Infos, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Reads the ccam_acte row for codeActe. The amount is looked up with the given activity and
    ''' phase at today's date, yet the returned activite and phase are always "1" and "0".
    ''' </summary>
    Public Function getInfosActeCCAM(codeActe As String, activite As String, phase As String) As CCAM_ActeSelect
        Dim acte As CCAM_ActeSelect
        Dim rs As DAO.Recordset
        Dim acteModifie As Boolean

        rs = CCAM_db.OpenRecordset("select * from ccam_acte where acte ='" & echapperSQL(codeActe) & "'")
        acte.code = rs.Fields("acte").Value
        acte.activite = "1"
        acte.phase = "0"
        acte.libelle = rs.Fields("libelle_court").Value
        acte.libellelong = rs.Fields("libelle").Value
        acte.montant = CCAM_RecupMontant(rs.Fields("acte").Value, activite, phase, Today, acteModifie)
        rs.Close()
        rs = Nothing
        Return acte

    End Function

    ''' <summary>
    ''' Returns the node's notes, or "" when no node has that id.
    ''' </summary>
    Public Function getNoteNodeArbre(id As Integer) As String
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset("select * from ccam_arborescence where id = " & id)
        If Not rs.EOF Then
            getNoteNodeArbre = rs.Fields("notes").Value
            rs.Close()
            Return getNoteNodeArbre
        End If
        rs.Close()
        Return ""
    End Function

    ''' <summary>
    ''' Returns every node in table order; a Null label becomes "", and parent is copied as stored.
    ''' </summary>
    Public Function getListeArborescenceCCAM() As List(Of infoArbreCCAM)
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset("select * from ccam_arborescence")
        getListeArborescenceCCAM = New List(Of infoArbreCCAM)
        Do Until rs.EOF
            Dim info As New infoArbreCCAM
            info.id = rs.Fields("id").Value
            info.libelle = videsinull(rs.Fields("libelle"))
            info.parent = rs.Fields("parent").Value
            getListeArborescenceCCAM.Add(info)
            rs.MoveNext()
        Loop
        rs.Close()

    End Function

    ''' <summary>
    ''' Rechercher actes CCAM dans la table des regroupements d'actes CCAM.
    ''' </summary>
    ''' <param name="strRecherche"></param>
    ''' <param name="rechercheParMotCle"></param>
    ''' <param name="cadreRechercheCCAM"></param>
    ''' <returns></returns>
    Public Function rechercheActeCCAM(strRecherche As String, rechercheParMotCle As Boolean, cadreRechercheCCAM As Short) As List(Of String)
        Dim res As Integer
        Dim Groupe As GroupeSV
        Dim ReponseSSV As String

        If rechercheParMotCle Then
            res = FISISV_SRT_RechercherParMotCle(strRecherche, cadreRechercheCCAM)
        Else
            res = FISISV_SRT_RechercherParFiltre(UCase(strRecherche))
        End If

        If (TrapSSVError(res) <> 0) Then
            rechercheActeCCAM = New List(Of String)
        Else
            ReponseSSV = New String(" ", 64000)
            res = FISISV_RecupStruct(0, ReponseSSV, 64000)
            ' Here the return value of FISISV_RecupStruct is compared with the group type;
            ' anything other than a search result group yields the empty list.
            If (res <> SSVTypTB_Resultat_Recherche) Then
                rechercheActeCCAM = New List(Of String)
            Else
                Groupe = New GroupeSV
                Groupe.Buffer = ReponseSSV
                Dim liste As List(Of String) = New List(Of String)
                ' Field 0 is skipped, and every field from 1 on is returned in order; a group with
                ' one field or fewer gives an empty list.
                For i As Integer = 1 To Groupe.NombreDeChamps - 1
                    liste.Add(Groupe.Champ(i))
                Next
                Return liste
            End If
        End If
    End Function

    ''' <summary>
    ''' Ouverture de la base CCAM, cherchée d'abord dans FIsiCCAM.ini puis tcsoin.ini.
    ''' </summary>
    Public Sub ouvrirBaseCCAM()
        Dim n As Integer
        Dim cestr As String = New String(" ", 255)
        n = GetPrivateProfileString("general", "baseccam", _
                                    "", cestr, 255, _
                                    "FISIccam.ini")
        If n = 0 Then
            n = GetPrivateProfileString("general", "baseccam", _
                            "", cestr, 255, _
                            "tcsoin.ini")

            If n = 0 Then
                'Si pas trouvé on met l'emplacement par défaut
                n = GetPrivateProfileString("general", "baseccam", _
                                            My.Application.Info.DirectoryPath & "\bd\" & "CCAM.mdb", _
                                            cestr, 255, _
                                            tcecini)
            End If
        End If
        ' n is the length returned by the lookup that succeeded, so Left strips the trailing
        ' padding from the 255-space buffer.
        base_ccam = DAODBEngine_definst.OpenDatabase(Left$(cestr, n))
    End Sub

    ''' <summary>
    ''' Filled differently by each reader: getInfoActeCCAM sets code, label, note and parent;
    ''' getListeActes sets only code and label; rechercheActeCCAMBase sets code, label, unit price
    ''' and grouping code.
    ''' </summary>
    Public Class infoActeCCAM
        Public codeActe As String
        Public libelle As String
        Public prixUnitaire As Decimal
        Public codeRegroupement As String
        Public note As String
        Public parent As Integer
    End Class

    Public Structure infoArbreCCAM
        Public id As Integer
        Public libelle As String
        Public parent As Integer
    End Structure

    ''' <summary>
    ''' Returns Nothing when the code is not in ccam_acte.
    ''' </summary>
    Public Function getInfoActeCCAM(codeActe As String) As infoActeCCAM
        Dim rs As DAO.Recordset

        rs = CCAM_db.OpenRecordset("select * from ccam_acte where acte ='" & echapperSQL(codeActe) & "'")
        If rs.EOF Then
            rs.Close()
            Return Nothing
        Else
            Dim info As New infoActeCCAM
            info.codeActe = rs.Fields("acte").Value
            info.libelle = rs.Fields("libelle").Value
            info.note = rs.Fields("notes").Value
            info.parent = rs.Fields("parent").Value
            rs.Close()
            rs = Nothing
            Return info
        End If

    End Function

    ''' <summary>
    ''' Retourne la liste des actes résultant du filtre de recherche.
    ''' </summary>
    ''' <param name="ClauseWhere"></param>
    ''' <param name="codeRegroupement"></param>
    Public Function getListeActes(ClauseWhere As String, codeRegroupement As String) As List(Of infoActeCCAM)
        Dim req As String
        Dim rs As DAO.Recordset
        Dim ok As Boolean

        req = "select * from ccam_acte " & ClauseWhere & " order by acte"
        rs = CCAM_db.OpenRecordset(req)

        getListeActes = New List(Of infoActeCCAM)
        Do Until rs.EOF
            ok = True
            System.Windows.Forms.Application.DoEvents()
            If codeRegroupement <> "" Then
                If Left(CCAM_RecupCodeRegroupement(CStr(rs.Fields("acte").Value), "1", Now), Len(codeRegroupement)) <> UCase(codeRegroupement) Then ok = False
            End If
            If ok Then
                Dim info As New infoActeCCAM
                info.codeActe = rs.Fields("acte").Value
                info.libelle = rs.Fields("libelle").Value
                getListeActes.Add(info)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Function

    ''' <summary>
    ''' The recordset is kept in rs_acte_ccam rather than closed, so that miseAJourActeCCAMBase can
    ''' edit the row found, or add one when it is at EOF. Returns Nothing when the code is absent.
    ''' </summary>
    Public Function rechercheActeCCAMBase(codeActe As String) As infoActeCCAM
        rs_acte_ccam = bdd.OpenRecordset("select * from ActesCCAM where CodeActeCCAM = '" & echapperSQL(codeActe) & "'")
        If Not rs_acte_ccam.EOF Then
            Return New infoActeCCAM() With {.codeActe = codeActe, _
                                            .libelle = rs_acte_ccam.Fields("libelle").Value, _
                                            .prixUnitaire = rs_acte_ccam.Fields("PrixUnitaire").Value, _
                                            .codeRegroupement = rs_acte_ccam.Fields("CodeRegroupement").Value}
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Matches code prefixes and label fragments with the * wildcard of DAO SQL. With actesPerso it
    ''' lists personal acts by code; otherwise it lists acts with a frequency above zero, most
    ''' frequent first.
    ''' </summary>
    Public Function getListeRechercheCCAM(actesPerso As Boolean, codeActe As String, libelle As String) As List(Of CCAM_ActeSelect)
        Dim req As String
        Dim rs As DAO.Recordset

        req = "select * from CCAM_praticien where idps = " & identtableprat & " and code_acte like '" & echapperSQL(codeActe) & "*' and libelle like '*" & echapperSQL(libelle) & "*'"

        If actesPerso Then
            req &= " and acteperso = true order by code_acte"
        Else
            req &= " and frequence > 0 order by frequence desc"
        End If
        rs = CCAM_db.OpenRecordset(req)

        getListeRechercheCCAM = New List(Of CCAM_ActeSelect)
        Do Until rs.EOF
            Dim info As CCAM_ActeSelect
            info = New CCAM_ActeSelect
            info.id = rs.Fields("id").Value
            info.code = videsinull(rs.Fields("code_acte"))
            info.activite = rs.Fields("activite").Value
            info.phase = rs.Fields("phase").Value
            info.montant = zerorsinull(rs.Fields("montant"))
            info.libelle = videsinull(rs.Fields("libelle"))
            info.libellelong = videsinull(rs.Fields("libelle_long"))
            info.actePerso = rs.Fields("acteperso").Value
            info.frequence = rs.Fields("frequence").Value
            getListeRechercheCCAM.Add(info)
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Sets the amount of the CCAM_praticien row with id idActe; the row is expected to exist.
    ''' </summary>
    Public Sub miseAJourMontantActe(idActe As Integer, montant As Decimal)
        Dim req As String = "select * from CCAM_praticien where id=" & idActe
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset(req)
        rs.Edit()
        rs.Fields("montant").Value = montant
        rs.Update()
        rs.Close()
    End Sub

    ''' <summary>
    ''' Relies on the two recordset fields already being open. It updates or adds the ActesCCAM row
    ''' under rs_acte_ccam and keeps only the first three characters of the grouping code. With the
    ''' personal-list option, it writes the rs_ccam row as activity "1", phase "0", empty labels and
    ''' the unit price, with frequency 0 on a new row. Without it, it only clears acteperso on the
    ''' row rs_ccam is positioned on.
    ''' </summary>
    Public Sub miseAJourActeCCAMBase(ajouterALaListeActesPerso As Boolean, info As infoActeCCAM)
        If rs_acte_ccam.EOF Then
            rs_acte_ccam.AddNew()
        Else
            rs_acte_ccam.Edit()
        End If
        rs_acte_ccam.Fields("CodeActeCCAM").Value = info.codeActe
        rs_acte_ccam.Fields("Libelle").Value = info.libelle
        rs_acte_ccam.Fields("CodeRegroupement").Value = Left(info.codeRegroupement, 3)
        rs_acte_ccam.Fields("PrixUnitaire").Value = info.prixUnitaire
        rs_acte_ccam.Update()
        If ajouterALaListeActesPerso Then
            If rs_ccam.EOF Then
                rs_ccam.AddNew()
                rs_ccam.Fields("frequence").Value = 0
            Else
                rs_ccam.Edit()
            End If
            rs_ccam.Fields("idps").Value = identtableprat
            rs_ccam.Fields("code_acte").Value = info.codeActe
            rs_ccam.Fields("activite").Value = "1"
            rs_ccam.Fields("phase").Value = "0"
            rs_ccam.Fields("libelle").Value = ""
            rs_ccam.Fields("libelle_long").Value = ""
            rs_ccam.Fields("montant").Value = info.prixUnitaire
            rs_ccam.Fields("acteperso").Value = True
            rs_ccam.Update()

        Else
            If Not rs_ccam.EOF Then
                rs_ccam.Edit()
                rs_ccam.Fields("acteperso").Value = False
                rs_ccam.Update()
            End If
        End If
    End Sub

    Public Function getLibelleCCAMHorsReference(codeActe As String) As String
        Return CCAM_RecupLibelleHR(codeActe)
    End Function

    Public Function getMontantCCAMHorsReference(codeActe As String) As Decimal
        Return CCAM_RecupMontantHR(codeActe)
    End Function

    ''' <summary>
    ''' Retourne le montant du supplement de charge d'un acte au tarif de reference
    ''' </summary>
    ''' <param name="acte">Code CCAM de l'acte (7 caracteres)</param>
    ''' <param name="activite">N° activite (1 caracteres)</param>
    ''' <param name="phase">N° Phase de traitement (1 caracteres)</param>
    ''' <param name="pDateRef">Date de reference</param>
    ''' <returns></returns>
    Public Function CCAM_RecupSupplementCharge(ByRef acte As String, ByRef activite As String, ByRef phase As String, ByRef pDateRef As Date) As Decimal
        Return CCAMmod.CCAM_RecupSupplementCharge(acte, activite, phase, pDateRef)
    End Function

    ''' <summary>
    ''' Savoir si l'acte est remboursable de façon exceptionnelle et retourne le montant de la tarification exceptionnelle.
    ''' NOTA : La TB-02 doit préalablement être accessible en consultation.
    ''' </summary>
    ''' <param name="acte">String : n° CCAM de l'acte (7 caractères)</param>
    ''' <param name="activite">String : n° de sous activité (1 caractère)</param>
    ''' <param name="phase">String : n° de phase de traitement (1 caractère)</param>
    ''' <param name="pDateRef">La date de référence</param>
    ''' <param name="oMontant">Le montant</param>
    ''' <returns></returns>
    Public Function CCAM_RecupRemboursementExceptionnel(ByRef acte As String, ByRef activite As String, ByRef phase As String, ByRef pDateRef As Date, ByRef oMontant As Decimal) As Boolean
        Return CCAMmod.CCAM_RecupRemboursementExceptionnel(acte, activite, phase, pDateRef, oMontant)
    End Function

    ''' <summary>
    ''' Retourne si l'acte est un acte des actes frequents.
    ''' </summary>
    ''' <param name="codeActe">Code CCAM de l'acte</param>
    ''' <param name="montant">Montant de l'acte</param> 
    ''' <returns>TRUE = acte present dans les actes frequents
    '''         FALSE = acte absent</returns>
    Public Function possedeActeCCAMPraticien(codeActe As String, montant As Decimal, activite As String, phase As String, actePerso As Boolean, frequent As Boolean)
        Dim req As String
        req = "select * from ccam_praticien " & _
        "where idps = " & identtableprat & " and code_acte ='" & echapperSQL(codeActe) & "'" & _
        " and montant = " & Mt2SQl(montant) & _
        " and activite = '" & echapperSQL(activite) & "'" & _
        " and phase = " & "'" & echapperSQL(phase) & "'"
        If actePerso Then
            req = req & " and acteperso = true"
        End If
        If frequent Then
            req = req & " and frequence > 0"
        End If
        rs = CCAM_db.OpenRecordset(req)
        If rs.EOF Then
            rs.Close()
            rs = Nothing
            Return False
        End If
        rs.Close()
        rs = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Suppression d'un acte personnel dans ccam_praticien.
    ''' </summary>
    ''' <param name="codeActe"></param>
    ''' <param name="montant"></param>
    Public Sub supprimerActePersoCCAMPraticien(codeActe As String, montant As Decimal)
        'Actes frequents
        If Not rs_acte_ccam.EOF Then rs_acte_ccam.Delete()

        'Actes personnels
        rs_ccam = base_ccam.OpenRecordset("select * from CCAM_Praticien where idps = " & identtableprat & " and code_acte = '" & echapperSQL(codeActe) & "' and montant = " & Mt2SQl(montant) & " and activite = '1' and phase = '0' ")
        If Not rs_ccam.EOF Then
            rs_ccam.Delete()
        End If
    End Sub

    ''' <summary>
    ''' Leaves rs_ccam open on the matching activity "1", phase "0" row, which is the row
    ''' miseAJourActeCCAMBase later edits. Returns True only when that row exists and is flagged
    ''' personal.
    ''' </summary>
    Public Function estActePersonnel(codeActe As String, montant As Decimal) As Boolean
        rs_ccam = base_ccam.OpenRecordset("select * from CCAM_Praticien where idps = " & identtableprat & " and code_acte = '" & echapperSQL(codeActe) & "' and montant = " & Mt2SQl(montant) & " and activite = '1' and phase = '0' ")
        If rs_ccam.EOF Then
            Return False
        Else
            If rs_ccam.Fields("acteperso").Value = True Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Public Sub CCAM_ChargerMC(ByRef c As System.Windows.Forms.ComboBox)
        Call CCAMmod.CCAM_ChargerMC(c)
    End Sub

    Public Function CCAM_CodeActiviteExiste(ByRef dateref As Date, ByRef code As String, ByRef acte As String) As Boolean
        Return CCAMmod.CCAM_CodeActiviteExiste(dateref, code, acte)
    End Function

    Public Function CCAM_CodePhaseExiste(ByRef dateref As Date, ByRef code As String, ByRef acte As String, ByRef activite As String) As Boolean
        Return CCAMmod.CCAM_CodePhaseExiste(dateref, code, acte, activite)
    End Function

    Public Function CCAM_CodeRegroupementExiste(ByRef code As String, ByRef dateref As Date) As Boolean
        Return CCAMmod.CCAM_CodeRegroupementExiste(code, dateref)
    End Function

    Public Function CCAM_CodeAssociationExiste(ByRef code As String, ByRef dateref As Date) As Boolean
        Return CCAMmod.CCAM_CodeAssociationExiste(code, dateref)
    End Function

    Public Function CCAM_DentOK(ByRef dent As String) As Boolean
        Return CCAMmod.CCAM_DentOK(dent)
    End Function

    ''' <summary>
    ''' Resets every work line from 1 to wmaxLignCCAM to the given activity and phase. It sets the
    ''' exceptional-reimbursement flag to "O" or " ". The charge supplement becomes "C" only when
    ''' one exists and auCabinet is set. Qualifiers and modifiers are cleared, the grouping code is
    ''' re-read, and amounts and forcing flags are zeroed. The line is then recomputed, and the
    ''' amount paid and personal amount are set from the base.
    ''' </summary>
    Public Sub reinitialiserSaisieCCAM(ByRef DateReference As String, activiteIn As String, phaseIn As String, auCabinet As Boolean)
        Dim CodeActeIn As String
        Dim activite As String
        Dim phase As String
        Dim montantdef As Decimal
        For c = 1 To wmaxLignCCAM

            CodeActeIn = facfse.wprestCCAM(c).wacteCCAM
            facfse.wprestCCAM(c).wactiviteCCAM = activiteIn
            facfse.wprestCCAM(c).wphasetraitementCCAM = phaseIn

            activite = facfse.wprestCCAM(c).wactiviteCCAM
            phase = facfse.wprestCCAM(c).wphasetraitementCCAM

            If CCAM_RecupRemboursementExceptionnel(CodeActeIn, activite, phase, DateReference, montantdef) = False Then
                facfse.wprestCCAM(c).wremboursementexceptionnelCCAM = " "
            Else
                facfse.wprestCCAM(c).wremboursementexceptionnelCCAM = "O"
            End If

            If CCAM_RecupSupplementCharge(CodeActeIn, activite, phase, DateReference) > 0 And auCabinet Then
                facfse.wprestCCAM(c).wsupplementchargeCCAM = "C"
            Else
                facfse.wprestCCAM(c).wsupplementchargeCCAM = ""
            End If
            facfse.wprestCCAM(c).wqualifdep = ""
            facfse.wprestCCAM(c).wcomplementp = ""
            facfse.wprestCCAM(c).wrmo = ""
            facfse.wprestCCAM(c).wep = ""
            facfse.wprestCCAM(c).wdatep = ""
            facfse.wprestCCAM(c).wdetaildent = ""
            facfse.wprestCCAM(c).wassociationCCAM = ""
            facfse.wprestCCAM(c).wDonneesCCAM = ""
            facfse.wprestCCAM(c).wextensionCCAM = ""
            facfse.wprestCCAM(c).wmodCCAM.modAMO(1) = ""
            facfse.wprestCCAM(c).wmodCCAM.modAMO(2) = ""
            facfse.wprestCCAM(c).wmodCCAM.modAMO(3) = ""
            facfse.wprestCCAM(c).wmodCCAM.modAMO(4) = ""
            facfse.wprestCCAM(c).wmodCCAM.modAMC(1) = ""
            facfse.wprestCCAM(c).wmodCCAM.modAMC(2) = ""
            facfse.wprestCCAM(c).wmodCCAM.modAMC(3) = ""
            facfse.wprestCCAM(c).wmodCCAM.modAMC(4) = ""
            facfse.wprestCCAM(c).wphasetraitementCCAM = phase
            facfse.wprestCCAM(c).wregroupementCCAM = CCAM_RecupCodeRegroupement(CodeActeIn, activite, DateReference)
            Call InitTableauControlesDansWork(c, True)

            facfse.wprestCCAM(c).wbaseremb = 0
            facfse.wprestCCAM(c).wmontantpersonnelpresta = 0
            facfse.wprestCCAM(c).wmontantpaye = 0
            For i = 0 To 5
                facfse.wprestCCAM(c).wdonneeforcee(i) = False
            Next

            ' For an act missing from the referential at the date, the grouping code and amount
            ' come from the off-referential data. Flags 1, 2 and 3 are forced so that the amount
            ' paid, the base and the unit price all keep that amount through the recalculation.
            If Not CCAM_ActeExiste(DateReference, facfse.wprestCCAM(c).wacteCCAM) Then
                'Acte hors referentiel
                facfse.wprestCCAM(c).wregroupementCCAM = CCAM_RecupCodeRegroupementHR(facfse.wprestCCAM(c).wacteCCAM)
                Dim mt As Decimal = CCAM_RecupMontantHR(facfse.wprestCCAM(c).wacteCCAM)
                facfse.wprestCCAM(c).wdonneeforcee(1) = True
                facfse.wprestCCAM(c).wmontantpaye = mt
                facfse.wprestCCAM(c).wdonneeforcee(2) = True
                facfse.wprestCCAM(c).wbaseremb = mt
                facfse.wprestCCAM(c).wdonneeforcee(3) = True
                facfse.wprestCCAM(c).wprixunitaire = mt
            End If

            BC1_LigneWork(situcps(situec).Fields(12), c, DateReference)
            CalculBaseTauxRembW_140_CCAM(c, DateReference)
            facfse.wprestCCAM(c).wmontantpaye = facfse.wprestCCAM(c).wbaseremb
            facfse.wprestCCAM(c).wmontantpersonnelpresta = facfse.wprestCCAM(c).wmontantpaye

            ' Depends on the value CC11 returns: when it returns 2, qualifdep is set to a single
            ' space instead of "".
            If CC11(DateReference, facfse.wprestCCAM(c).wacteCCAM) = 2 Then
                facfse.wprestCCAM(c).wqualifdep = " "
            End If
        Next c


    End Sub

    ''' <summary>
    ''' Finds the personal row holding the current amount. If that amount already equals the
    ''' reference amount, it informs the user and returns False. Otherwise montant, passed ByRef, is
    ''' replaced by the reference amount before the question is asked, so the caller sees the new
    ''' value even when the user declines. Returns True only when the row was saved.
    ''' </summary>
    Public Function remettreActeAuTarifDeReference(codeActe As String, ByRef montant As Decimal, activite As String, phase As String) As Boolean
        Dim acteModifie As Boolean
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset("select * from CCAM_Praticien where idps = " & identtableprat & " and code_acte = '" & echapperSQL(codeActe) & _
                                            "' and montant = " & Mt2SQl(montant) & _
                                            " and activite = '" & echapperSQL(activite) & "'" & _
                                            " and phase = " & "'" & echapperSQL(phase) & "' ")
        If Not rs.EOF Then
            If montant = CCAM_RecupMontant(codeActe, activite, phase, Now, acteModifie) Then
                MsgBox("Cet acte est déjà au tarif de référence (" & VB6.Format(montant, "0.00") & " €)", MsgBoxStyle.Information)
                rs.Close()
                rs = Nothing
                Return False
            End If
            montant = CCAM_RecupMontant(codeActe, activite, phase, Now, acteModifie)
            If MsgBox("Voulez-vous vraiment remettre cet acte personnel au tarif de référence (" & VB6.Format(montant, "0.00") & " €) ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                rs.Edit()
                rs.Fields("montant").Value = montant
                rs.Update()
                rs.Close()
                rs = Nothing
                Return True
            End If
        End If
        rs.Close()
        rs = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Supprime un acte dans les actes personnels.
    ''' </summary>
    ''' <param name="codeActe"></param>
    ''' <param name="montant"></param>
    ''' <param name="activite"></param>
    ''' <param name="phase"></param>
    ''' <param name="actePerso">TRUE = suppression dans les actes personnels,
    '''                         FALSE = suppression dans les actes fréquents</param>
    ''' <param name="supprimerTotalement">TRUE = supprime l'acte complètement de la base,
    '''                                   FALSE, met la frequence a 0</param>
    ''' <returns></returns>
    Public Function supprimerActeDesActesFrequents(codeActe As String, ByRef montant As Decimal, activite As String, phase As String, actePerso As Boolean, supprimerTotalement As Boolean) As Boolean
        Dim req As String = "select * from CCAM_Praticien " & _
                                                     "where idps = " & identtableprat & _
                                                     " and code_acte = '" & echapperSQL(codeActe) & "'" & _
                                                     " and montant = " & Mt2SQl(montant) & _
                                                     " and activite = '" & echapperSQL(activite) & "'" & _
                                                     " and phase = '" & echapperSQL(phase) & "' "
        If actePerso Then
            req &= "and acteperso=true"
        Else
            req &= "and acteperso=false"
        End If
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset(req, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not rs.EOF Then
            If supprimerTotalement Then
                rs.Delete()
            Else
                rs.Edit()
                rs.Fields("frequence").Value = 0
                rs.Update()
            End If
            rs.Close()
            Return True
        Else
            rs.Close()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Ajout d'un acte dans les actes personnels.
    ''' </summary>
    ''' <param name="codeActe"></param>
    ''' <param name="montant"></param>
    ''' <param name="activite"></param>
    ''' <param name="phase"></param>
    Public Sub ajouterAuxActesPersonnels(codeActe As String, ByRef montant As Decimal, activite As String, phase As String)
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset("select * from CCAM_Praticien " & _
                                                        "where idps = " & identtableprat & _
                                                        " and code_acte = '" & echapperSQL(codeActe) & "'" & _
                                                        " and montant = " & Mt2SQl(montant) & _
                                                        " and activite = '" & echapperSQL(activite) & "'" & _
                                                        " and phase = '" & echapperSQL(phase) & "' ")
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("idps").Value = identtableprat
            rs.Fields("code_acte").Value = codeActe
            rs.Fields("activite").Value = activite
            rs.Fields("phase").Value = phase
            rs.Fields("libelle").Value = CCAM_RecupLibelle(False, codeActe)
            rs.Fields("libelle_long").Value = CCAM_RecupLibelle(True, codeActe)
            rs.Fields("montant").Value = montant
            rs.Fields("acteperso").Value = True
            rs.Fields("frequence").Value = 0
            rs.Update()

        Else
            rs.Edit()
            rs.Fields("montant").Value = montant
            rs.Fields("acteperso").Value = True
            rs.Update()
        End If
        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Only clears the personal flag, so the row and its frequency remain for the frequent-acts
    ''' list. Returns False when no personal row matches.
    ''' </summary>
    Public Function supprimerDesActesPersonnels(codeActe As String, montant As Decimal, activite As String, phase As String) As Boolean
        Dim rs As DAO.Recordset = CCAM_db.OpenRecordset("select * from CCAM_Praticien " & _
                                                        "where idps = " & identtableprat & _
                                                        " and acteperso=true" & _
                                                        " and code_acte = '" & echapperSQL(codeActe) & "'" & _
                                                        " and montant = " & Mt2SQl(montant) & _
                                                        " and activite = '" & echapperSQL(activite) & "'" & _
                                                        " and phase = '" & echapperSQL(phase) & "' ")
        If Not rs.EOF Then
            rs.Edit()
            rs.Fields("acteperso").Value = False
            rs.Update()
            rs.Close()
            Return True
        End If
        rs.Close()
        Return False
    End Function

    Public Sub InitTableauControlesDansWork(ByRef ligneWork As Int32, ByRef faireToutReforcer As Boolean)
        Call mControlesCCAM.InitTableauControlesDansWork(ligneWork, faireToutReforcer)
    End Sub

    ''' <summary>
    ''' One TB13-1 grouping code as collected by getListeCodesRegroupement, with datemodif in
    ''' DD/MM/YYYY form and empty when modif is False.
    ''' </summary>
    Public Structure infosCodeRegroupement
        Public code As String
        Public lib_Renamed As String
        Public modif As Boolean
        Public datemodif As String
    End Structure

    ''' <summary>
    ''' One saved entry as listed by getListeSaisieCCAM; montant is the sum over its lines, and
    ''' activite and phase stay unset for an entry with no line.
    ''' </summary>
    Public Structure infosSaisie
        Public id As Integer
        Public libelle As String
        ''' <summary>
        ''' The list the entry belongs to (CCAM_Saisie.idliste; 2 for the personal CCAM acts).
        ''' </summary>
        Public idliste As Integer
        Public code As String
        Public raccourci As String
        Public activite As String
        Public phase As String
        Public montant As Decimal
    End Structure

    ''' <summary>
    ''' Code and label taken from the first two fields of an SSV result group.
    ''' </summary>
    Public Structure infosAssociation
        Public code As String
        Public libelle As String
    End Structure

End Module
