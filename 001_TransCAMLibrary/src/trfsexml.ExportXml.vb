' Builds the electronic care-sheet state from an imported XML invoice; exportXML is the entry
' point. It loads the patient either from the database or from the Vitale card, checks the
' invoice, resolves the prescriber and hands the invoice to chargerfsexml. The other routines
' share the same module-level structures, Strfse.facfse (header, contract block and prestation
' lines) and facxml (the imported data). chargecontratcompxml and setContratXML fill the
' complementary contract block, chargerLigneXML copies one entered line and ajoutenuitxml adds the
' night supplement. BC99_XML sends the prestation lines to the SSV rules engine as keyword groups
' and writes back the computed reimbursement bases. The globals situec and benec are read as
' preconditions in several places.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module trfsexml

    ''' <summary>
    ''' Fills the complementary contract block cc in two passes: first straight from the XML fields
    ''' with blank defaults, then, when recherche_OC yields an organism number, overriding those
    ''' values from that organism's mutuelles4 row.
    ''' </summary>
    Sub chargecontratcompxml()

        Dim rs As DAO.Recordset = Nothing
        Dim modegestion As Short
        Dim dernieresituation As Date

        Strfse.facfse.ident.cc.aiguillage = facxml.ident.codests
        Strfse.facfse.ident.cc.contrat = facxml.ident.contratcomp
        Strfse.facfse.ident.cc.contratEDI = ""
        Strfse.facfse.ident.cc.criteresecondaire = ""
        Strfse.facfse.ident.cc.desactivationSTS = False
        Strfse.facfse.ident.cc.domaine = facxml.ident.domainecomp
        Strfse.facfse.ident.cc.hote = ""
        Strfse.facfse.ident.cc.identifiantassureAMC = ""
        Strfse.facfse.ident.cc.indictrt = facxml.ident.traitementcomp
        Strfse.facfse.ident.cc.noadherent = facxml.ident.adhcomp
        If facxml.ident.entdefcomp = True Then Strfse.facfse.ident.cc.nonaccordAMO = "D" Else Strfse.facfse.ident.cc.nonaccordAMO = " "
        Strfse.facfse.ident.cc.normeretour = ""
        Strfse.facfse.ident.cc.operateurreglement = ""
        Strfse.facfse.ident.cc.piecejustif = ""
        Strfse.facfse.ident.cc.referencejustif = "                "
        Strfse.facfse.ident.cc.Routage = facxml.ident.routagecomp
        Strfse.facfse.ident.cc.service = ""
        Strfse.facfse.ident.cc.typecontrat = ""
        Strfse.facfse.ident.cc.typeservice = ""
        ' widentct is reset here so that a failed lookup leaves it at 0, and every
        ' mutuelles4-based step below is skipped.
        widentct = 0
        ' recherche_OC gets the trimmed contract number and the insured's regime, caisse and
        ' centre from the Vitale record; widentct and modegestion are read after this call as its
        ' results.
        If recherche_OC(benec, dernieresituation, Microsoft.VisualBasic.RTrim(facxml.ident.contratcomp), VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), facxml.ident.routagecomp, "", "", "", widentct, modegestion) = True Then
            sqlstr = "select * from mutuelles4 where numero=" & VB6.Format(Str(widentct), "0")
            If sqlstr Is Nothing Then sqlstr = ""
            rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If (rs.EOF And rs.BOF) Then

            Else
            End If
        End If

        If widentct > 0 Then
            If (rs.EOF And rs.BOF) Then

            Else
                Strfse.facfse.ident.cc.typeconvention = videsinull(rs.Fields("typeconvention"))
                ' typecontrat is formatted to two digits, so a stored 5 becomes "05".
                Strfse.facfse.ident.cc.typecontrat = VB6.Format(zerosinull(rs.Fields("typecontrat")), "00")

                If Strfse.facfse.ident.cc.typeconvention = "  " And Strfse.facfse.ident.cc.Routage = "RO" Then
                    Strfse.facfse.ident.cc.typeconvention = "RO"
                End If
            End If

            ' These repeated empty-recordset checks close the snapshot and leave, keeping only the
            ' cc fields set so far.
            If (rs.EOF And rs.BOF) Then rs.Close() : Exit Sub

            Strfse.facfse.ident.cc.criteresecondaire = videsinull(rs.Fields("criteresecondaire"))

            If (rs.EOF And rs.BOF) Then rs.Close() : Exit Sub
            ' For any routing other than "RO", indictrt comes from the row. attestationpapier "0"
            ' gives "00"; otherwise typeaccord "H" gives "12", "T" gives "22" and anything else
            ' "32". For example, attestationpapier "1" with typeaccord "T" yields "22".
            If Strfse.facfse.ident.cc.Routage <> "RO" Then
                Select Case videsinull(rs.Fields("attestationpapier"))
                    Case "0"
                        Strfse.facfse.ident.cc.indictrt = "00"
                    Case Else
                        Select Case videsinull(rs.Fields("typeaccord"))
                            Case "H"
                                Strfse.facfse.ident.cc.indictrt = "12"
                            Case "T"
                                Strfse.facfse.ident.cc.indictrt = "22"
                            Case Else
                                Strfse.facfse.ident.cc.indictrt = "32"
                        End Select
                End Select
            End If
            If (rs.EOF And rs.BOF) Then rs.Close() : Exit Sub

            ' The database switch and routing replace the XML values only when they are not blank.
            ' Routing is taken from the row, upper-cased, only when the XML supplied none.
            If videsinull(rs.Fields("aiguillageSTS")) <> "" Then Strfse.facfse.ident.cc.aiguillage = videsinull(rs.Fields("aiguillageSTS"))
            If videsinull(rs.Fields("Routage")) <> "" Then
                If Strfse.facfse.ident.cc.Routage = "" Then
                    Strfse.facfse.ident.cc.Routage = UCase(rs.Fields("Routage").Value)
                End If
            End If

            If (rs.EOF And rs.BOF) Then rs.Close() : Exit Sub
            ' traitehote runs before traitedomaine so that the domain step receives the host just
            ' computed. The last argument is 1 when the XML carries a complementary attestation,
            ' else 0.
            If facxml.ident.attestationcomp Then
                Strfse.facfse.ident.cc.hote = traitehote(rs, Strfse.facfse.ident.cc.Routage, Strfse.facfse.ident.cc.hote, Strfse.facfse.ident.cc.domaine, 1)
                Strfse.facfse.ident.cc.domaine = traitedomaine(rs, Strfse.facfse.ident.cc.Routage, Strfse.facfse.ident.cc.hote, Strfse.facfse.ident.cc.domaine, 1)
            Else
                Strfse.facfse.ident.cc.hote = traitehote(rs, Strfse.facfse.ident.cc.Routage, Strfse.facfse.ident.cc.hote, Strfse.facfse.ident.cc.domaine, 0)
                Strfse.facfse.ident.cc.domaine = traitedomaine(rs, Strfse.facfse.ident.cc.Routage, Strfse.facfse.ident.cc.hote, Strfse.facfse.ident.cc.domaine, 0)
            End If

            ' This management mode from recherche_OC is what traiteindictrt receives further down.
            Strfse.facfse.ident.cc.modegestion = modegestion

            If (rs.EOF And rs.BOF) Then rs.Close() : Exit Sub

        End If

        If widentct > 0 Then
            ' For CMU attestations the contract number selects the flag. "99999997" sets
            ' choixcmucaisse. "88888888" sets choixcmureferencee and cmuenvoidirect and rewrites
            ' the contract as "       R". Any other number sets choixcmuautre.
            If facxml.ident.attcmu Then
                If facxml.ident.contratcomp = "99999997" Then
                    choixcmucaisse = True
                ElseIf facxml.ident.contratcomp = "88888888" Then
                    choixcmureferencee = True
                    facxml.ident.contratcomp = "       R"
                    cmuenvoidirect = True
                Else
                    choixcmuautre = True
                End If
            End If
            ' This runs after the mapping above and overwrites indictrt, criteresecondaire and
            ' typeconvention, so these lines hold the final values; the "RO" default for a blank
            ' convention is applied again.
            Strfse.facfse.ident.cc.indictrt = traiteindictrt(Strfse.facfse.ident.cc.modegestion, False, benec, True, True, facxml.ident.traitementcomp, rs.Fields("attestationpapier"), rs.Fields("typeaccord"))
            Strfse.facfse.ident.cc.criteresecondaire = videsinull(rs.Fields("criteresecondaire"))
            Strfse.facfse.ident.cc.typeconvention = videsinull(rs.Fields("typeconvention"))
            If Strfse.facfse.ident.cc.typeconvention = "  " And Strfse.facfse.ident.cc.Routage = "RO" Then Strfse.facfse.ident.cc.typeconvention = "RO"

        End If
        ' rs is still Nothing when recherche_OC fails, so only an opened snapshot is closed here.
        If rs IsNot Nothing Then rs.Close()

    End Sub

    ''' <summary>
    ''' Sends the prestation lines of saisie entry indice to the SSV rules engine and stores the
    ''' returned bases in Strfse.facfse.prest. Returns False when situec is 0, when a line group is
    ''' rejected, or when the "C-Base" rule fails.
    ''' </summary>
    Function BC99_XML(ByRef indice As Object, ByRef codeconvention As String, ByRef d As Date) As Boolean

        ' The buffer holds 10000 characters, the same size passed to FISISV_RecupStruct when
        ' results are read back.
        Dim str As New VB6.FixedLengthString(10000)

        Dim tcareference As String
        Dim ij As Integer
        Dim i, boucle As Integer
        ' i counts the lines sent, and it bounds how many result structures are read back.
        i = 0
        If (situec > 0) Then


            ' After the input zone is opened, each group follows the same steps: it is built in
            ' gsvmotcle, serialised with Buffer(), appended by FISISV_SRT_CompleterZoneEntree, and
            ' the returned string is written back into gsvmotcle.
            Dim resDebut As Integer = FISISV_SRT_CommencerZoneEntree()
            Dim errSSV As Short = -1
            Dim messErrSSV As String = ""
            TrapSSVError(resDebut, errSSV, messErrSSV)
            gsvmotcle.SupprimerChamps()
            ' Group 3400 is the header, carrying the convention code and the executing caisse.
            gsvmotcle.TypeDeGroupe = 3400
            gsvmotcle.AjouterChamp(codeconvention)
            gsvmotcle.AjouterChamp(VB6.Format(CaisseExecutant, "##0"))

            tcareference = gsvmotcle.Buffer()
            Dim resFonc = FISISV_SRT_CompleterZoneEntree(tcareference, CInt(gsvmotcle.Taillebuffer))
            gsvmotcle.Buffer = tcareference
            errSSV = -1
            messErrSSV = ""
            TrapSSVError(resFonc, errSSV, messErrSSV)


            boucle = 1

            ' Lines are numbered from 1, up to 201. The loop stops at the first zero slot in
            ' prestfac, so lines after a gap are never sent.
            While boucle <= 201
                If Strfse.saisiefse(indice).prestfac(boucle) = 0 Then Exit While
                i = i + 1
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3420
                gsvmotcle.AjouterChamp(Trim(boucle))
                ' The date is sent as yyyymmdd followed by "0000".
                gsvmotcle.AjouterChamp(VB6.Format(d, "yyyymmdd0000"))
                gsvmotcle.AjouterChamp(VB6.Format(Strfse.saisiefse(indice).lieuexec, "0"))
                gsvmotcle.AjouterChamp("")
                gsvmotcle.AjouterChamp(Strfse.facfse.prest(boucle).presta_Renamed)
                gsvmotcle.AjouterChamp(Strfse.facfse.prest(boucle).activiteCCAM)
                gsvmotcle.AjouterChamp(Strfse.facfse.prest(boucle).phasetraitementCCAM)
                gsvmotcle.AjouterChamp(Trim(Strfse.facfse.prest(boucle).modCCAM.modAMO(1)))
                gsvmotcle.AjouterChamp(Trim(Strfse.facfse.prest(boucle).modCCAM.modAMO(2)))
                gsvmotcle.AjouterChamp(Trim(Strfse.facfse.prest(boucle).modCCAM.modAMO(3)))
                gsvmotcle.AjouterChamp(Trim(Strfse.facfse.prest(boucle).modCCAM.modAMO(4)))
                gsvmotcle.AjouterChamp(Trim(Strfse.facfse.prest(boucle).associationCCAM))
                gsvmotcle.AjouterChamp(Trim(Strfse.facfse.prest(boucle).remboursementexceptionnelCCAM))
                gsvmotcle.AjouterChamp(Trim(Strfse.facfse.prest(boucle).supplementchargeCCAM))

                ' When a line has no executant of its own, fields 8 and 9 of the current CPS
                ' situation identify the executant.
                If Trim(Strfse.saisiefse(indice).executantligne.numident) = "" Then
                    gsvmotcle.AjouterChamp(situcps(CInt(situec)).Fields(8))
                    gsvmotcle.AjouterChamp(situcps(CInt(situec)).Fields(9))
                Else
                    gsvmotcle.AjouterChamp(Trim(Strfse.saisiefse(indice).executantligne.numident))
                    gsvmotcle.AjouterChamp(Trim(Strfse.saisiefse(indice).executantligne.cleident))
                End If


                tcareference = gsvmotcle.Buffer()
                resFonc = FISISV_SRT_CompleterZoneEntree(tcareference, CInt(gsvmotcle.Taillebuffer))
                gsvmotcle.Buffer = tcareference
                errSSV = -1
                messErrSSV = ""
                TrapSSVError(resFonc, errSSV, messErrSSV)
                ' Only a failure on the 3420 line group aborts the function; errors on the header
                ' and price groups go only to TrapSSVError.
                If resFonc <> 0 Then Return False

                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3411
                gsvmotcle.AjouterChamp(Trim(boucle))
                ' The price is sent in hundredths: 23.5 is formatted "23.50", converted back to
                ' 23.5 and multiplied to 2350. Formatting rounds it to two decimals first.
                gsvmotcle.AjouterChamp(Trim(CDbl(VB6.Format(Strfse.facfse.prest(boucle).prixunitaire, "###0.00")) * 100))
                tcareference = gsvmotcle.Buffer()
                resFonc = FISISV_SRT_CompleterZoneEntree(tcareference, CInt(gsvmotcle.Taillebuffer))
                gsvmotcle.Buffer = tcareference
                errSSV = -1
                messErrSSV = ""
                TrapSSVError(resFonc, errSSV, messErrSSV)
                boucle = boucle + 1
            End While

            Dim res As Integer
            tcareference = "C-Base"

            res = FISISV_SRT_AppliquerRegle(tcareference)

            errSSV = 0
            messErrSSV = ""
            TrapSSVError(res, errSSV, messErrSSV)
            If res = 0 Then

                ' Result structure ij-1 is written to prestation ij, one read per line sent;
                ' structures of any type other than 3421 are ignored.
                For ij = 1 To i
                    FISISV_RecupStruct(ij - 1, str.Value, 10000)
                    gsvmotcle.Buffer = str.Value

                    Select Case gsvmotcle.TypeDeGroupe
                        Case 3421
                            ' When donneeforcee(2) is set, the entered base is kept and copied to
                            ' the theoretical AMO base. Otherwise fields 1 and 3 are divided by
                            ' 100, so "2350" becomes 23.5. Field 2 always sets the base outside
                            ' the flat-rate part.
                            If Strfse.facfse.prest(ij).donneeforcee(2) = False Then
                                Strfse.facfse.prest(ij).baseremb = Val(gsvmotcle.Champ(1)) / 100
                                Strfse.facfse.prest(ij).baserembthAMO = Val(gsvmotcle.Champ(3)) / 100
                            Else
                                Strfse.facfse.prest(ij).baserembthAMO = Strfse.facfse.prest(ij).baseremb
                            End If
                            Strfse.facfse.prest(ij).baserembhorsforfait = Val(gsvmotcle.Champ(2)) / 100

                        Case Else

                    End Select
                Next
                BC99_XML = True

            Else

                BC99_XML = False
            End If

        Else
            BC99_XML = False
        End If

    End Function
    Sub chargerLigneXML(ByVal indexLigne As Integer)
        Dim ligne As lignexml = saisiexml(indexLigne + 1)
        Strfse.saisiefse(indexLigne).datesaisie = ligne.datesaisie
        Strfse.saisiefse(indexLigne).prestasaisie = ligne.prestasaisie
        Strfse.saisiefse(indexLigne).appasaisi = ligne.appasaisi
        If ligne.ald <> "" Then
            Strfse.saisiefse(indexLigne).ald = ligne.ald
        Else
            Strfse.saisiefse(indexLigne).ald = facxml.ident.aldfse
        End If
    End Sub
    ''' <summary>
    ''' Acts only when the XML names a prescriber without an identifier. When no row matches, the
    ''' user is asked for an identifier, which is kept only if verificationIdentPrescripteur accepts
    ''' it. When rows match, the first row's identifier and stored name are taken, with a warning if
    ''' more than one matched.
    ''' </summary>
    Sub verifierPrescripteur()
        Dim sqlstr As String
        Dim rs As DAO.Recordset
        Dim inputStr As String
        Dim erreurClePresc As Boolean

        If facxml.ident.idprescripteur = "" And facxml.ident.nomprescrip <> "" Then
            ' The name is normalised and its single quotes are doubled, so that it forms a valid
            ' SQL string literal.
            sqlstr = "select count(*) as nombre from prescripteur where nompresc like '" & Replace(normalizenomprenom(facxml.ident.nomprescrip), "'", "''") & "'"
            rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If (rs.EOF = True And rs.BOF = True) Then
            Else
                If rs.Fields("nombre").Value = 0 Then
                    inputStr = InputBox("Le prescripteur n'a pas été identifié" & vbNewLine & "Entrez son identification", "Identifiant prescripteur", "")
                    If inputStr <> "" Then
                        If verificationIdentPrescripteur(erreurClePresc, inputStr) Then
                            facxml.ident.idprescripteur = inputStr
                        Else
                            If erreurClePresc Then
                                MsgBox("La clé du prescripteur est invalide. Le numéro n'est pas pris en compte")
                            Else
                                MsgBox("Le numéro de prescripteur est invalide")
                            End If
                        End If
                    End If
                Else
                    If rs.Fields("nombre").Value > 1 Then
                        MsgBox("Le nom du prescripteur est ambigu : plusieurs noms correspondent. Le premier est pris.")
                    End If
                    sqlstr = "select * from prescripteur where nompresc like '" & Replace(normalizenomprenom(facxml.ident.nomprescrip), "'", "''") & "'"
                    ' The count snapshot is closed before rs is reused for the detail query.
                    rs.Close()
                    rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    ' The identifier is zero-padded to nine digits, so 1234 becomes "000001234".
                    facxml.ident.idprescripteur = VB6.Format(zerosinull(rs.Fields("identpresc")), "000000000")
                    facxml.ident.nomprescrip = videsinull(rs.Fields("nompresc"))
                End If
            End If
            rs.Close()
            rs = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Each early exit returns an empty structure, so retour_ok stays False unless every step
    ''' succeeds.
    ''' </summary>
    Public Function exportXML(ByVal parametresExportXML As parametresExportXMLStr) As retourExportXMLStr
        Dim retour As retourExportXMLStr

        If situec = 0 Then
            Return New retourExportXMLStr()
        End If

        If gtimerxml() < 0 Then
            Return New retourExportXMLStr()
        End If
        identvit = 99999

        ' A new patient given in the XML is added to the base only when controle_patient_xml
        ' returns a non-negative result.
        If patientnvxml.assurenom <> "" Then
            If controle_patient_xml() >= 0 Then
                interface_librairie.ajout_patient_xml(patientnvxml)
            End If
        End If
        If patientxml.nom = "" And patientxml.ssassure = "" Then
            encoursxml = False
            Return New retourExportXMLStr()
        End If

        ' With no reader, or in forced modes 1 and 2, the patient is loaded from the database and
        ' a manual Vitale record is built; otherwise the card itself is read.
        If pasdelecteur Or (forcermodeXML = 1) Or (forcermodeXML = 2) Then
            ' benec 0 means no beneficiary. It becomes 1 only when exportXmlPatient finds the
            ' patient, and the check below ends the export while it is still 0.
            benec = 0
            retour = interface_librairie.exportXmlPatient(patientxml, patientnvxml.assurenom, patientnvxml.beneficiairenom)
            If retour.chargementPatientOk Then
                benec = 1
                vbcartevitale.chargerconstcommelirevitale()
                interface_librairie.charger_vitale_manuel(parametresExportXML.enSMG)
                VITALE.assure.FieldsCount = 9
                conversion4_101()
            End If
            If benec = 0 Then
                Log("Patient non trouvé dans la base " & patientxml.nom & " " & patientxml.prenom)

                encoursxml = False
                Return New retourExportXMLStr()
            End If
            chargerconstcompunquarante()
            If forcermodeXML = 2 Then
                Dim retourcontrolesCarteVitale As Integer
                ' In mode 2, a negative control result returns retour as filled so far, with
                ' retour_ok still False.
                retourcontrolesCarteVitale = chargerssvitalexml()
                If retourcontrolesCarteVitale < 0 Then
                    Return retour
                Else
                    If facxml.ident.attcmu = False Then
                        retour.utiliseCarteVitale = True
                    End If
                End If
            End If
        Else
            retour = New retourExportXMLStr()
            lecturemanuellevitale = True
            Strfse.facfse.ident.fsesansvitale = False
            ' The three flags are Or-ed and compared with 0, so the card is read only when none of
            ' them is set.
            If (enlecturevit Or structures_publiques_cps.enlecturecps Or pasdelecteur) = 0 Then
                retour.maj_retour_carte_vitale_xml = True
                retour.acte_en_serie = facxml.ident.actserie
                Dim retourChargementCarteVitaleXML As retourChargementCarteVitaleXMLStr
                retourChargementCarteVitaleXML = lire_carte_vitale_xml(parametresExportXML)
                retour.retourChargementCarteVitaleXML = retourChargementCarteVitaleXML
            End If
            ' Identity fields are copied to retour only when benec equals 1 after the card read.
            If benec = 1 Then
                retour.chargementPatientOk = True
                retour.secuAssu = vitale.assure.Fields(VITALE_NUMERO_IMMAT)
                retour.clesecuassu = vitale.assure.Fields(VITALE_CLE_MATRICULE)
                retour.nom = patient(benec).nom
                retour.prenom = patient(benec).prenom
                retour.nom2 = patient(benec).nom
                retour.prenom2 = patient(benec).prenom
            End If
            lecturemanuellevitale = False


        End If
        If forcermodeXML = 2 Then
            retour.forcerModeSansVitale = True
        End If

        ' The order matters: the invoice is checked first, then the prescriber is resolved (which
        ' may fill idprescripteur), and only then does chargerfsexml receive facxml.
        If controlefsexml() < 0 Then
            Return retour
        End If
        verifierPrescripteur()
        If interface_librairie.chargerfsexml(nblignesxml, patientxml, facxml) < 0 Then
            Return retour
        End If


        If forcermodeXML = 2 Then
            If facxml.ident.attcmu = False Then
                retour.utiliseCarteVitale = True
            End If

            ' In mode 2 the sheet is marked as built without Vitale, after chargerfsexml has run;
            ' the card-reading branch sets this flag to False instead.
            Strfse.facfse.ident.fsesansvitale = True
        End If

        retour.retour_ok = True

        Return retour

    End Function

    ''' <summary>
    ''' Overwrites only these contract fields, using upper-cased XML values and fixed defaults, with
    ''' piecejustif always "2". Other cc fields, such as contrat and indictrt, are left as they
    ''' were.
    ''' </summary>
    Sub setContratXML()
        Strfse.facfse.ident.cc.contratEDI = ""
        Strfse.facfse.ident.cc.domaine = UCase(facxml.ident.domainecomp)
        Strfse.facfse.ident.cc.noadherent = UCase(facxml.ident.adhcomp)
        Strfse.facfse.ident.cc.Routage = UCase(facxml.ident.routagecomp)
        Strfse.facfse.ident.cc.service = ""
        Strfse.facfse.ident.cc.typeservice = ""
        Strfse.facfse.ident.cc.piecejustif = "2"
        Strfse.facfse.ident.cc.identifiantassureAMC = UCase(facxml.ident.assurecomp)
        Strfse.facfse.ident.cc.operateurreglement = ""

    End Sub

	''' <summary>
	''' Adds the night supplement to the prestations of entry indice1 whose code autorisenuitferie
	''' allows. It visits slots 0 to 201 and skips zero slots. Slot 0 always qualifies; later slots
	''' qualify only with diviseur 1. Because complementp changes from " " to "N", calling this
	''' again adds nothing more.
	''' </summary>
	Sub ajoutenuitxml(ByRef indice1)
		Dim aff As Short
		Dim c As String
		aff = 0
		For aff = 0 To 201
			If saisiefse(indice1).prestfac(aff) <> 0 Then
				c = saisiefse(indice1).prestasaisie
				If facfse.prest(saisiefse(indice1).prestfac(aff)).diviseur = 1 Or aff = 0 Then
					If autorisenuitferie(facfse.prest(saisiefse(indice1).prestfac(aff)).presta_Renamed) Then
						If facfse.prest(saisiefse(indice1).prestfac(aff)).complementp = " " Then
							facfse.prest(saisiefse(indice1).prestfac(aff)).complementp = "N"
							facfse.prest(saisiefse(indice1).prestfac(aff)).montantpaye = facfse.prest(saisiefse(indice1).prestfac(aff)).montantpaye + complementprestationnuit
						End If
					End If
				End If
			End If
		Next aff
	End Sub
End Module
