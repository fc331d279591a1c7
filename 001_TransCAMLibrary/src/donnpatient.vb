' Builds display text for a payer organisation from the orgadest table, and exports one
' beneficiary's VITALE data to an INI-format file. libelleregime and libelledestinataire pick a
' DAO query by regime code, retry with a looser query when nothing matches, and format the first
' row found. exporterDossierDorderix reads two folders and a file name from the dorderix section
' of tcecini$ and passes them, with benec, to exportdossiervitale. That routine writes keys
' through exportdonneeini into a temporary file, hex-encoding text with tohexasigems and
' reformatting dates with cvdateaaaammjjtiret, then renames the file into the target folder. The
' lookups need bdd open, and the export needs VITALE loaded for the beneficiary index it is given.
Imports Microsoft.VisualBasic.Compatibility

Public Module donnpatient
    Public libspe As String
    Public psconcerneparcours As Boolean
    ''' <summary>
    ''' Returns one organisation description for a regime, caisse and centre, or "" when no query
    ''' applies. aveccrlf puts name, address, town and phone on separate lines with vbCrLf;
    ''' otherwise the same parts are joined on one line with double spaces.
    ''' </summary>
    Public Function libelleregime(regime As String, caisse As String, centre As String, aveccrlf As Boolean) As String
        libelleregime = ""
        ' The test is an exact string match, so "0349" or " 349" go on to the database lookup.
        If caisse = "349" Then
            libelleregime = "Carte de test du CNDA"
            Exit Function
        End If
        Dim sqlreg As String
        sqlreg = ""
        ' Val reads leading digits, so regime "01" selects Case 1, and a blank or non-numeric
        ' regime gives 0. Caisse is also passed through Val, which keeps it numeric inside the SQL
        ' text.
        Select Case Val(regime)
            Case 5
                sqlreg = "select * from orgadest where regime=" & Val(regime)
            Case 1
                sqlreg = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse)
            Case 3
                ' For regime 3 the centre is compared as text exactly as given, with single quotes
                ' doubled so they stay inside the SQL literal.
                sqlreg = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse) & " and centre='" & Replace(centre, "'", "''") & "'"
            Case 0
            Case Else
                ' Every other regime compares the centre with a "0" put in front: centre "123"
                ' becomes centre='0123'.
                sqlreg = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse) & " and centre='0" & Replace(centre, "'", "''") & "'"
        End Select
        ' Regime 0, which also covers blank or non-numeric input, returns "" without opening a
        ' recordset.
        If sqlreg = "" Then Exit Function
        Dim rsreg As DAO.Recordset
        rsreg = bdd.OpenRecordset(sqlreg, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF both true means the snapshot has no rows; the retry then drops the centre
        ' and, except for regime 5, keeps only regime and caisse.
        If rsreg.EOF And rsreg.BOF Then
            If Val(regime) = 5 Then
                sqlreg = "select * from orgadest where regime=" & Val(regime)
            Else
                sqlreg = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse)
            End If
            ' The first recordset is closed before the variable is reused for the retry query.
            rsreg.Close()
            rsreg = Nothing
            rsreg = bdd.OpenRecordset(sqlreg, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            ' When the retry also finds nothing, the text echoes the raw regime, caisse and centre
            ' strings; only the aveccrlf form adds the line saying no information was found.
            If rsreg.EOF And rsreg.BOF Then
                If aveccrlf Then
                    libelleregime = "Régime : " & regime & " Caisse : " & caisse & " Centre : " & centre & vbCrLf & "Pas d'information sur le régime destinataire"
                Else
                    libelleregime = "Régime : " & regime & " Caisse : " & caisse & " Centre : " & centre
                End If
            Else ' pas de centre et caisse mais un regime
                If aveccrlf Then
                    ' Only the current (first) row is used even if several match; each field goes
                    ' through videsinull before it is joined.
                    libelleregime = videsinull(rsreg.Fields("libelle")) & " (" & videsinull(rsreg.Fields("libelleregime")) & ")" & vbCrLf & videsinull(rsreg.Fields("adresse1")) & " " & videsinull(rsreg.Fields("adresse2")) & vbCrLf & videsinull(rsreg.Fields("codpost")) & " " & videsinull(rsreg.Fields("ville")) & vbCrLf & "Tél : " & videsinull(rsreg.Fields("telephone")) & " Fax : " & videsinull(rsreg.Fields("fax"))
                Else
                    libelleregime = videsinull(rsreg.Fields("libelle")) & " (" & videsinull(rsreg.Fields("libelleregime")) & ")  " & videsinull(rsreg.Fields("adresse1")) & " " & videsinull(rsreg.Fields("adresse2")) & "  " & videsinull(rsreg.Fields("codpost")) & " " & videsinull(rsreg.Fields("ville")) & "  Tél : " & videsinull(rsreg.Fields("telephone")) & " Fax : " & videsinull(rsreg.Fields("fax"))
                End If
            End If
            ' pas de centre ni caisse
        Else ' resultat avec caisse et centre
            If aveccrlf Then
                libelleregime = videsinull(rsreg.Fields("libelle")) & " (" & videsinull(rsreg.Fields("libelleregime")) & ")" & vbCrLf & videsinull(rsreg.Fields("adresse1")) & " " & videsinull(rsreg.Fields("adresse2")) & vbCrLf & videsinull(rsreg.Fields("codpost")) & " " & videsinull(rsreg.Fields("ville")) & vbCrLf & "Tél : " & videsinull(rsreg.Fields("telephone")) & " Fax : " & videsinull(rsreg.Fields("fax"))
            Else
                libelleregime = videsinull(rsreg.Fields("libelle")) & " (" & videsinull(rsreg.Fields("libelleregime")) & ")  " & videsinull(rsreg.Fields("adresse1")) & " " & videsinull(rsreg.Fields("adresse2")) & "  " & videsinull(rsreg.Fields("codpost")) & " " & videsinull(rsreg.Fields("ville")) & "  Tél : " & videsinull(rsreg.Fields("telephone")) & " Fax : " & videsinull(rsreg.Fields("fax"))
            End If
        End If
        ' Every path that opened a recordset reaches this close; the two early exits return before
        ' any recordset exists.
        rsreg.Close()
        rsreg = Nothing
    End Function
    ''' <summary>
    ''' Same lookup, fallback and output format as libelleregime; only the regime 3 query differs,
    ''' matching the caisse and centre arguments against other columns.
    ''' </summary>
    Public Function libelledestinataire(regime As String, caisse As String, centre As String, aveccrlf As Boolean) As String
        libelledestinataire = ""
        If caisse = "349" Then
            libelledestinataire = "Carte de test du CNDA"
            Exit Function
        End If
        Dim sqlreg As String
        sqlreg = ""
        Select Case Val(regime)
            Case 5
                sqlreg = "select * from orgadest where regime=" & Val(regime)
            Case 1
                sqlreg = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse)
            Case 3
                ' Here caisse is matched against destinataire and centre against centreinfo, both
                ' as numbers through Val, so centre "012" matches centreinfo 12.
                sqlreg = "select * from orgadest where regime=" & Val(regime) & " and destinataire=" & Val(caisse) & " and centreinfo=" & Val(centre) & ""
            Case 0
            Case Else
                sqlreg = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse) & " and centre='0" & Replace(centre, "'", "''") & "'"
        End Select
        If sqlreg = "" Then Exit Function
        Dim rsreg As DAO.Recordset
        rsreg = bdd.OpenRecordset(sqlreg, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsreg.EOF And rsreg.BOF Then
            If Val(regime) = 5 Then
                sqlreg = "select * from orgadest where regime=" & Val(regime)
            Else
                sqlreg = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse)
            End If
            rsreg.Close()
            rsreg = Nothing
            rsreg = bdd.OpenRecordset(sqlreg, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            ' A second miss gives the same placeholder text as libelleregime, built from the raw
            ' arguments.
            If rsreg.EOF And rsreg.BOF Then
                If aveccrlf Then
                    libelledestinataire = "Régime : " & regime & " Caisse : " & caisse & " Centre : " & centre & vbCrLf & "Pas d'information sur le régime destinataire"
                Else
                    libelledestinataire = "Régime : " & regime & " Caisse : " & caisse & " Centre : " & centre
                End If
            Else ' pas de centre et caisse mais un regime
                If aveccrlf Then
                    libelledestinataire = videsinull(rsreg.Fields("libelle")) & " (" & videsinull(rsreg.Fields("libelleregime")) & ")" & vbCrLf & videsinull(rsreg.Fields("adresse1")) & " " & videsinull(rsreg.Fields("adresse2")) & vbCrLf & videsinull(rsreg.Fields("codpost")) & " " & videsinull(rsreg.Fields("ville")) & vbCrLf & "Tél : " & videsinull(rsreg.Fields("telephone")) & " Fax : " & videsinull(rsreg.Fields("fax"))
                Else
                    libelledestinataire = videsinull(rsreg.Fields("libelle")) & " (" & videsinull(rsreg.Fields("libelleregime")) & ")  " & videsinull(rsreg.Fields("adresse1")) & " " & videsinull(rsreg.Fields("adresse2")) & "  " & videsinull(rsreg.Fields("codpost")) & " " & videsinull(rsreg.Fields("ville")) & "  Tél : " & videsinull(rsreg.Fields("telephone")) & " Fax : " & videsinull(rsreg.Fields("fax"))
                End If
            End If
            ' pas de centre ni caisse
        Else ' resultat avec caisse et centre
            If aveccrlf Then
                libelledestinataire = videsinull(rsreg.Fields("libelle")) & " (" & videsinull(rsreg.Fields("libelleregime")) & ")" & vbCrLf & videsinull(rsreg.Fields("adresse1")) & " " & videsinull(rsreg.Fields("adresse2")) & vbCrLf & videsinull(rsreg.Fields("codpost")) & " " & videsinull(rsreg.Fields("ville")) & vbCrLf & "Tél : " & videsinull(rsreg.Fields("telephone")) & " Fax : " & videsinull(rsreg.Fields("fax"))
            Else
                libelledestinataire = videsinull(rsreg.Fields("libelle")) & " (" & videsinull(rsreg.Fields("libelleregime")) & ")  " & videsinull(rsreg.Fields("adresse1")) & " " & videsinull(rsreg.Fields("adresse2")) & "  " & videsinull(rsreg.Fields("codpost")) & " " & videsinull(rsreg.Fields("ville")) & "  Tél : " & videsinull(rsreg.Fields("telephone")) & " Fax : " & videsinull(rsreg.Fields("fax"))
            End If
        End If
        rsreg.Close()
        rsreg = Nothing
    End Function
    ''' <summary>
    ''' Turns an all-digit string of length 6 or more into dashed form by position: "12345678" gives
    ''' "1234-56-78". A 6-digit input gives "1234-56-" because Mid past the end returns "". Any
    ''' other input is returned unchanged.
    ''' </summary>
    Public Function cvdateaaaammjjtiret(dateentree As String) As String
        If IsNumeric(dateentree) And Len(dateentree) >= 6 Then
            cvdateaaaammjjtiret = Mid(dateentree, 1, 4) & "-" & Mid(dateentree, 5, 2) & "-" & Mid(dateentree, 7, 2)
        Else
            cvdateaaaammjjtiret = dateentree
        End If
    End Function
    ''' <summary>
    ''' Thin wrapper over the WritePrivateProfileString API: it creates the file and section when
    ''' missing, and replaces the value if the key already exists in that section. The API's return
    ''' value is not checked.
    ''' </summary>
    Public Sub exportdonneeini(application As String, cle As String, valeur As String, fichier As String)
        WritePrivateProfileString(application, cle, valeur, fichier)
    End Sub

    Public Sub exporterDossierDorderix()
        Dim dossiertemp As String = ""
        Dim fichier As String = ""
        Dim dossier As String = ""
        ' A 255-character buffer is refilled with spaces before each read, so text left from the
        ' previous key cannot remain in it.
        Dim tampon As New VB6.FixedLengthString(255)
        Dim Longueur As Integer
        tampon.Value = Space(255)
        ' The API returns the number of characters copied, and Left trims the buffer to that
        ' length. A missing key yields the default "c:\transcam".
        Longueur = GetPrivateProfileString("dorderix", "dossiertemp", "c:\transcam", tampon.Value, 255, tcecini$)
        dossiertemp = Left(tampon.Value, Longueur)
        ' The folders get a trailing backslash so they can be joined directly with the file name.
        If Right(dossiertemp, 1) <> "\" Then dossiertemp = dossiertemp + "\"
        tampon.Value = Space(255)
        Longueur = GetPrivateProfileString("dorderix", "dossier", "c:\transcam", tampon.Value, 255, tcecini$)
        dossier = Left(tampon.Value, Longueur)
        If Right(dossier, 1) <> "\" Then dossier = dossier + "\"
        tampon.Value = Space(255)
        ' The file name is used as read, with "test.ini" as its default; the same name is joined
        ' to the temporary folder for writing and to the target folder for the rename.
        Longueur = GetPrivateProfileString("dorderix", "fichiertemp", "test.ini", tampon.Value, 255, tcecini$)
        fichier = Left(tampon.Value, Longueur)
        ' With no settings at all, both folders resolve to "c:\transcam\", so the file is written
        ' and renamed inside the same folder.
        exportdossiervitale(dossiertemp, dossier, fichier, benec)
    End Sub
    ''' <summary>
    ''' The parameters are untyped, so they are passed as Object; beneficiaire indexes VITALE.benef
    ''' and VITALE.cbenef, and fichier is the temporary file name.
    ''' </summary>
    Public Sub exportdossiervitale(dossiertemp, dossier, fichier, beneficiaire)
        Dim i As Integer
        Dim j As Integer
        Dim ind_line As Short
        Dim ind_lu As Short
        ind_line = 1
        ind_lu = 0
        Dim sectionini As String
        sectionini = "line-" & VB6.Format(ind_line, "0")
        ' ind_lu is 1 for quality "00", or for quality "06" when both beneficiaire and indbvit are
        ' 1. In every other case it stays 0, which later adds a second line section.
        If VITALE.benef(beneficiaire).Fields(VITALE_QUALITE) = "00" Then
            ind_lu = 1
        End If
        If VITALE.benef(beneficiaire).Fields(VITALE_QUALITE) = "06" Then
            If beneficiaire = 1 Then
                If indbvit = 1 Then
                    ind_lu = 1
                End If
            End If
        End If
        ' c_lu is written as a plain digit, while most values below are hex-encoded.
        exportdonneeini(sectionini, "c_lu", VB6.Format(ind_lu, "0"), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_id_nompatronymique", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_NOM_PATRO)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_id_nomusuel", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_NOM_USUEL)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_id_prenomusuel", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_PRENOM)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_id_datenaissance", cvdateaaaammjjtiret(VITALE.benef(beneficiaire).Fields(VITALE_DATE_NAISSANCE)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_id_ranggemellaire", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_RANG_GEMELLAIRE)), dossiertemp & fichier)
        ' The number and its key are joined with a single space before encoding, so the space
        ' itself appears as hex 20 in the output.
        exportdonneeini(sectionini, "c_id_nirassure", tohexasigems(VITALE.assure.Fields(VITALE_NUMERO_IMMAT) & " " & VITALE.assure.Fields(VITALE_CLE_MATRICULE)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_ro_coderegime", tohexasigems(VITALE.assure.Fields(VITALE_CODE_REGIME)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_ro_caisserattachement", tohexasigems(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_ro_centregestionnaire", tohexasigems(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_ro_codegestion", tohexasigems(VITALE.assure.Fields(VITALE_CODE_GESTION)), dossiertemp & fichier)
        ' Val and "#0" drop leading zeros before encoding: quality "06" becomes "6", written as
        ' "36".
        exportdonneeini(sectionini, "c_ro_qualite", tohexasigems(VB6.Format(Val(VITALE.benef(beneficiaire).Fields(VITALE_QUALITE)), "#0")), dossiertemp & fichier)
        Dim nbpercc As Integer
        nbpercc = VITALE.cbenef(beneficiaire).nbpercc
        ' The certified NIR and its date are written only when that field is non-empty, so the
        ' keys may be absent from the file.
        If Not VITALE.benef(beneficiaire).Fields(VITALE_NIR_CERTIFIE) = "" Then
            exportdonneeini(sectionini, "c_id_nircertifie", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_NIR_CERTIFIE) + " " + VITALE.benef(beneficiaire).Fields(VITALE_CLE_NIR_CERTIFIE)), dossiertemp & fichier)
            exportdonneeini(sectionini, "c_id_datecertification", cvdateaaaammjjtiret(VITALE.benef(beneficiaire).Fields(VITALE_DATE_NIR_CERTIFIE)), dossiertemp & fichier)
        End If
        exportdonneeini(sectionini, "c_id_adresse", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_ADRESSE)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_amo_codeservice", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_SERVICE_AMO)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_amo_debutservice", cvdateaaaammjjtiret(VITALE.benef(beneficiaire).Fields(VITALE_DEBUT_SERVICE_AMO)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_amo_finservice", cvdateaaaammjjtiret(VITALE.benef(beneficiaire).Fields(VITALE_FIN_SERVICE_AMO)), dossiertemp & fichier)
        Dim nbmut As Integer
        Dim nbpermut As Integer
        If VITALE.cbenef(beneficiaire).nbmutuelle > 0 Then
            nbmut = VITALE.cbenef(beneficiaire).nbmutuelle
            For i = 1 To nbmut
                ' An entry whose identifier equals NO_CONTRAT_CMU goes to the c_cmu keys; any
                ' other entry goes to the c_rc and c_mut keys.
                If VITALE.cbenef(beneficiaire).mutuelle(i).Fields(VITALE_MUT_IDENT) = NO_CONTRAT_CMU Then
                    ' ouverture cmu
                    exportdonneeini(sectionini, "c_cmu_typecmu", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(i).Fields(VITALE_MUT_IDENT)), dossiertemp & fichier)
                    If VITALE.cbenef(beneficiaire).nbpermutuelle > 0 Then
                        nbpermut = VITALE.cbenef(beneficiaire).nbpermutuelle
                        ' The period loop runs over all of the beneficiary's periods for every
                        ' matching entry. Rewriting the same key in one section keeps only the
                        ' last value, so c_cmu_debut and c_cmu_fin end up holding the last period.
                        For j = 1 To nbpermut
                            exportdonneeini(sectionini, "c_cmu_debut", cvdateaaaammjjtiret(VITALE.cbenef(beneficiaire).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS)), dossiertemp & fichier)
                            exportdonneeini(sectionini, "c_cmu_fin", cvdateaaaammjjtiret(VITALE.cbenef(beneficiaire).perdmut(j).Fields(VITALE_MUT_FINDROITS)), dossiertemp & fichier)
                        Next
                    End If
                Else
                    exportdonneeini(sectionini, "c_rc_nioamc", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(i).Fields(VITALE_MUT_IDENT)), dossiertemp & fichier)
                    exportdonneeini(sectionini, "c_mut_servicesassocies", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(i).Fields(VITALE_MUT_SERVICESSTS)), dossiertemp & fichier)
                    exportdonneeini(sectionini, "c_mut_indictrt", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(i).Fields(VITALE_MUT_INDICTRT)), dossiertemp & fichier)
                    exportdonneeini(sectionini, "c_mut_codests", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(i).Fields(VITALE_MUT_AIGUILLAGESTS)), dossiertemp & fichier)
                    If VITALE.cbenef(beneficiaire).nbpermutuelle > 0 Then
                        nbpermut = VITALE.cbenef(beneficiaire).nbpermutuelle
                        For j = 1 To nbpermut
                            ' This value is written raw, neither hex-encoded nor date-formatted,
                            ' and like the keys above it keeps only the last period written.
                            exportdonneeini(sectionini, "c_rc_periodesmutuelle", VITALE.cbenef(beneficiaire).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), dossiertemp & fichier)
                        Next
                    End If
                End If
            Next
        End If
        Dim nbdoncomp As Integer
        If VITALE.cbenef(beneficiaire).nbdonneescomp > 0 Then
            nbdoncomp = VITALE.cbenef(beneficiaire).nbdonneescomp
            ' Each complementary entry writes the same key names into the same section, so with
            ' two entries the file keeps only the second entry's values.
            For i = 1 To nbdoncomp
                exportdonneeini(sectionini, "c_amc_numcompB2", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_COMPB2)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_numcompedi", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_COMPEDI)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_numadherent", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_ADHERENT)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_indictraitement", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_INDICTRT)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_debutvaliditedonnees", cvdateaaaammjjtiret(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_finvaliditedonnees", cvdateaaaammjjtiret(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_FINVALID)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_coderoutageflux", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_ROUTAGE)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_identhote", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_IDENTHOTE)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_nomdomaine", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_DOMAINE)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_codests", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_AIGUILLAGESTS)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_typeservice", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_TYPSERVSTS)), dossiertemp & fichier)
                exportdonneeini(sectionini, "c_amc_servicesassocies", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(i).Fields(VITALE_COMPL_SERVICESSTS)), dossiertemp & fichier)
            Next
        End If
        ' Moves to section "line-2", so every later write in this routine lands there instead of
        ' in "line-1".
        If ind_lu = 0 Then ' si pas lecture de l'assuré dans la presente lecture alors reecriture des infos
            ind_line = 2
            sectionini = "line-" & VB6.Format(ind_line, "0")
            exportdonneeini(sectionini, "c_lu", VB6.Format(ind_lu, "0"), dossiertemp & fichier)
        End If
        ' rowcount in section "dw" is the number of line sections written: 1 when ind_lu is 1,
        ' otherwise 2.
        exportdonneeini("dw", "rowcount", VB6.Format(ind_line, "0"), dossiertemp & fichier)
        ' When ind_lu is 1 this rewrites the same value already in "line-1"; otherwise it goes
        ' into "line-2".
        exportdonneeini(sectionini, "c_id_nirassure", tohexasigems(VITALE.assure.Fields(VITALE_NUMERO_IMMAT) & " " & VITALE.assure.Fields(VITALE_CLE_MATRICULE)), dossiertemp & fichier)
        If ind_lu = 0 Then 'si pas lecture de l'assuré dans la presente lecture alors reecriture des infos
            ' Scans beneficiaries 1 to indbvit - 1 for quality "00"; if several match, the last
            ' one's values remain. If none match, "line-2" has no name or birth date keys.
            For i = 1 To indbvit - 1
                If VITALE.benef(i).Fields(VITALE_QUALITE) = "00" Then
                    ' c_id_nomusuel here is filled from the VITALE_NOM_PATRO field, not from
                    ' VITALE_NOM_USUEL as in line-1.
                    exportdonneeini(sectionini, "c_id_nomusuel", tohexasigems(VITALE.benef(i).Fields(VITALE_NOM_PATRO)), dossiertemp & fichier)
                    exportdonneeini(sectionini, "c_id_prenomusuel", tohexasigems(VITALE.benef(i).Fields(VITALE_PRENOM)), dossiertemp & fichier)
                    exportdonneeini(sectionini, "c_id_datenaissance", cvdateaaaammjjtiret(VITALE.benef(i).Fields(VITALE_DATE_NAISSANCE)), dossiertemp & fichier)
                End If
            Next
        End If
        exportdonneeini(sectionini, "c_ro_coderegime", tohexasigems(VITALE.assure.Fields(VITALE_CODE_REGIME)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_ro_caisserattachement", tohexasigems(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_ro_centregestionnaire", tohexasigems(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_ro_codegestion", tohexasigems(VITALE.assure.Fields(VITALE_CODE_GESTION)), dossiertemp & fichier)
        ' The card serial number and end-of-validity date are written only to the current section,
        ' which is "line-2" when ind_lu is 0.
        exportdonneeini(sectionini, "c_carte_numserie", tohexasigems(VITALE.assure.Fields(VITALE_NUMERO_SERIE)), dossiertemp & fichier)
        exportdonneeini(sectionini, "c_carte_finvalidite", cvdateaaaammjjtiret(VITALE.assure.Fields(VITALE_DATE_FIN_VALIDITE)), dossiertemp & fichier)
        Dim accicourant As Integer
        accicourant = VITALE.accidenttravail.FieldsCount
        ' Processes pending window messages 100,001 times before the rename, so the length of this
        ' pause depends on machine speed and on how many messages are waiting.
        For i = 0 To 100000
            System.Windows.Forms.Application.DoEvents()
        Next i
        ' If the rename fails, the file stays in the temporary folder under its temporary name
        ' and the failure is written to the log.
        On Error Resume Next
        ' The stamp uses yyyy, mm, dd, then hh (hours), nn (minutes) and ss (seconds).
        ' Beneficiary 2 gives a name starting "sv-B02-".
        Rename(dossiertemp & fichier, dossier & "sv-" & "B" & VB6.Format(beneficiaire, "00") & "-" & VB6.Format(Now, "yyyymmddhhnnss") & ".txt")
        If Err.Number <> 0 Then Log("Echec de l'export du dossier vitale vers " & dossier & " : " & Err.Description)
    End Sub

    ''' <summary>
    ''' Converts each character to the hex form of its Asc code and joins the results with no
    ''' separator: "AB" gives "4142". Hex does not pad, so a character with a code below 16 adds one
    ''' digit, not two. Empty input gives "".
    ''' </summary>
    Public Function tohexasigems(entree) As String
        tohexasigems = ""
        Dim i As Integer
        Dim hexa As String
        Dim lent As Integer
        lent = Len(entree)
        For i = 1 To lent
            hexa = Hex(Asc(Mid(entree, i, 1)))
            tohexasigems = tohexasigems + hexa
        Next i
    End Function
End Module
