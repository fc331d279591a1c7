Imports Microsoft.VisualBasic.Compatibility

Partial Public Module ssvfse

    '========================================================================================
    ' Msgboxe
    '========================================================================================
    Function msgboxe(ByRef Texte As Object, ByRef param As Object) As Integer
        'implantation du msgbox
        If param = vbOKOnly Then
            msgboxe = MsgBox(Texte & Chr(10) & Chr(13), vbExclamation)
        Else
            ' Any param other than vbOKOnly gets vbCritical added, and the caller reads the OK or
            ' Cancel result.
            msgboxe = MsgBox(Texte & Chr(10) & Chr(13) & "OK pour voir les anomalies suivantes" & Chr(10) & Chr(13) & "Annuler pour abandonner", param + vbCritical)
        End If
    End Function

    ''' <summary>
    ''' True and False are stored in a Short, so callers get -1 or 0. Test for nonzero, not for 1.
    ''' </summary>
    Public Function necessiteprescription(ByRef prestap As String) As Short

        majcsv.sqlstr = "select * from prestadiv where codeprestation='" & Replace(Trim(prestap), "'", "''") & "'"
        'est-ce que la presta necessite une prescription
        snapcont = bdd.OpenRecordset(majcsv.sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' With no row, the answer is no prescription, and the SF question is never asked.
        If snapcont.EOF And snapcont.BOF Then
            necessiteprescription = False
            snapcont.Close()
            snapcont = Nothing
        Else
            snapcont.MoveFirst()

            If videsinull(snapcont.Fields("prescription")) = "O" Then
                necessiteprescription = True
            Else
                necessiteprescription = False
            End If

            snapcont.Close()
            snapcont = Nothing

            ' For SF, the user's answer overrides the table: 0 means not asked yet, 1 means yes, 2
            ' means no. The answer is kept in validpasprescrippoursf, and nothing here sets it
            ' back to 0.
            If prestap = "SF" Then
                If validpasprescrippoursf = 0 Then
                    If MsgBox("Le traitement SF est-il l'observation et le traitement à domicile d'une grossesse demandant une surveillance intensive (soumise à prescription médicale)", vbYesNo) = vbYes Then
                        validpasprescrippoursf = 1
                        necessiteprescription = True
                    Else
                        validpasprescrippoursf = 2
                        necessiteprescription = False
                    End If
                ElseIf validpasprescrippoursf = 1 Then
                    necessiteprescription = True
                ElseIf validpasprescrippoursf = 2 Then
                    necessiteprescription = False
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' True only when prescont matches prestap and coef falls inside the bounds. A bound of 0 or
    ''' below is not checked, and coef must be under 10000. For example, with coefmin 0 and coefmax
    ''' 15, 15 passes and 15.5 fails.
    ''' </summary>
    Public Function controlecoefficient(ByRef prestap As String, ByRef coef As Single) As Boolean
        controlecoefficient = False
        'controle rapide prescrpriovprec

        'permission existe et la valeur de coef doit etre inferieure ou egale a coefmax
        If prescont.presta_Renamed = prestap Then
            If prescont.coefmin > 0 Then
                If prescont.coefmin > coef Then
                    GoTo coeffaux
                End If
            End If
            If prescont.coefmax > 0 Then
                If prescont.coefmax < coef Then
                    GoTo coeffaux
                End If
            End If
            'l'osphé est par defaut autorise portée a 4 digits. on pourrait se limiter a 3 
            If coef >= 10000.0# Then
                GoTo coeffaux
            End If
            controlecoefficient = True
            Exit Function
        ElseIf prescont.presta_Renamed = "" Then
            GoTo coeffaux
        Else
            ' A presta that is neither the one in prescont nor empty shows this message and
            ' returns False.
            MsgBox("Voir AB controlecoefficient avec presta invalide")
        End If
coeffaux:
        Exit Function

    End Function

    ''' <summary>
    ''' Returns False whenever formatting must stop; True only after every check passes. On the way
    ''' it may reread the card, overwrite oldnum and oldnompre, and change third-party payment
    ''' flags, even on paths that return False.
    ''' </summary>
    Public Function verifier_fse_avant_mise_en_forme(ByRef timer_vitale As System.Windows.Forms.Timer, dateFeuilleDeSoins As String) As Boolean
        If facfse.ident.fseTLA Then
            Dim config As TLAmod.eConfigTLA
            config = TLAmod.TLA_Config()
            If config = TLAmod.eConfigTLA.eConfigTLA_NADA Then
                Cursor.Current = Cursors.Default
                MsgBox("Aucun TLA n'est configuré sur ce poste, " & vbNewLine &
                       "il n'est pas possible de signer une facture en mode TLA.",
                 vbExclamation, "TransCAM")
                verifier_fse_avant_mise_en_forme = False
                Exit Function
            ElseIf (config = TLAmod.eConfigTLA.eConfigTLA_130) And (facfse.ident.avec_DRE Or facfse.ident.en_dreSsFse) Then
                Cursor.Current = Cursors.Default
                MsgBox("Tous les TLA configuré sur ce poste sont en version 1.3." & vbNewLine _
                       & vbNewLine _
                       & "Les TLA 1.3x n'acceptant pas les DRE," & vbNewLine _
                       & "il n'est pas possible de signer une DRE en mode TLA.",
                 vbExclamation, "TransCAM")
                verifier_fse_avant_mise_en_forme = False
                Exit Function
            ElseIf config = TLAmod.eConfigTLA.eConfigTLA_130_140 And (facfse.ident.avec_DRE Or facfse.ident.en_dreSsFse) Then
                ' With 1.3 and 1.4 TLAs configured, this is only a warning, and the checks
                ' continue.
                MsgBox("Un ou plusieurs TLA 1.3x sont configurés sur ce poste." & vbNewLine _
                       & vbNewLine _
                       & "Les TLA 1.3x n'acceptant pas les DRE," & vbNewLine _
                       & "cette facture ne pourra pas être chargée que dans un TLA 1.4.",
                 vbExclamation, "TransCAM")
            End If
        End If

        Dim avecDroitscmu As Boolean
        Dim dateforclos As Date
        Dim contcbv As Integer

        ' The forclusion state is reset on every call, before any early return.
        forclost = 0    'initialise la forclusion

        'controle du patient choisi
        'le vitale est PE. il decide
        'si vitale dit non avec AMO il faut au moins savoir si il a des droits AMC pour utiliser le pat tparty ou les controles AMC vis a vis des decrets d honoraires ...
        'la fse sans vitale peut etre aussi assuree par le pat tparty
        If benec = 0 Then
            Cursor.Current = Cursors.Default
            MsgBox("Il faut au moins choisir un patient" & Chr(10) & Chr(13) & "Ou bien lire une carte VITALE")
            Return False
        End If

        'Si procédure agrément non engagée
        If encoursagrement <> 1 Then
            ' On vérifie si on avait déjà facturé ce patient ET le ou les libellés d'actes dans la même journée
            Try

                Dim libAct As String = ""
                Dim libActs As List(Of structures_publiques_fse.tPresta) = getActesFacture()
                Dim i As Integer
                For i = 0 To libActs.Count - 1
                    If i > 0 Then libAct &= ","
                    libAct &= libActs(i).codePresta
                Next

                Dim query As String
                ' Acts must match as one exact, ordered, comma-joined list. For example, AMI then
                ' AMI gives "AMI,AMI". The same codes in another order find no row.
                query = "Select * FROM STOCKAGE_DES WHERE SDES_NOSECU='" & Replace(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), "'", "''") & "' AND SDES_PRENOMPATIENT='" & Replace(VITALE.benef(benec).Fields(VITALE_PRENOM), "'", "''") & "' AND SDES_ACTES_FACTURE='" & Replace(libAct, "'", "''") & "'"

                'Rechercher dans STOCKAGE_DES si un de ces actes est présent pour le patient
                Dim stdes As DAO.Recordset = bdd.OpenRecordset(query, DAO.RecordsetTypeEnum.dbOpenDynaset)
                Dim silodejafacture As Boolean = False
                While Not stdes.EOF
                    Dim num As String = stdes.Fields("SDES_CODE").Value
                    'Dans STOCKAGE_FSE, rechercher les blocs FSE non signés non supprimés pour ce patient
                    Dim stdfse As DAO.Recordset = bdd.OpenRecordset("select * from STOCKAGE_FSE where (SFSE_SIGNEE = False AND SFSE_CODE_STOCK = " & num & ") order by SFSE_CODE", DAO.RecordsetTypeEnum.dbOpenDynaset)
                    While Not stdfse.EOF

                        Dim blocbrut As String = stdfse.Fields("SFSE_SSVBLOC").Value
                        ' Only blocks whose text starts with "001610" are decoded. Field 3 is
                        ' compared with the act code and field 1 with the act date.
                        If Left(blocbrut, 6) = "001610" Then
                            Dim bloc As SSVBloc
                            bloc = InterfaceSSV.SSVBuffer2Bloc(blocbrut)
                            Dim prescoderech As String = bloc.Fields(3)
                            Dim datederech As String = bloc.Fields(1)
                            'Si presta et code presta sont déjà contenus dans un bloc existant (non encore facturé) -> message
                            Dim j As Integer
                            For j = 0 To libActs.Count - 1
                                ' The act date is formatted as the block writes it, year, month,
                                ' day, hour and minute. It has to equal block field 1 character
                                ' for character.
                                If prescoderech = libActs(j).codePresta And datederech = VB6.Format(libActs(j).dateActe, "yyyymmddhhnn") Then
                                    silodejafacture = True
                                    ' This leaves only the inner loop over STOCKAGE_FSE. The outer
                                    ' loop keeps reading rows, and the flag stays True.
                                    Exit While
                                End If
                            Next
                        End If
                        stdfse.MoveNext()
                    End While
                    stdfse.Close()
                    stdes.MoveNext()
                End While
                stdes.Close()
                If silodejafacture Then
                    Cursor.Current = Cursors.Default
                    If (MsgBox("Attention ces actes ont déjà étés facturés le même jour pour le même patient, êtes vous sûr de vouloir continuer ? (ces actes pourraient être rejetés)", vbYesNo) = vbYes) Then
                        Cursor.Current = Cursors.WaitCursor
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
                Log(ex.Message)
            End Try
        End If

        ' The card compared here is the one saved by the last secured pass of this function.
        If oldnum = VITALE.assure.Fields(VITALE_NUMERO_IMMAT) And oldnompre = VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) Then
            Cursor.Current = Cursors.Default
            If MsgBox("Nouvelle feuille de soins pour le même patient ?", vbYesNo) = vbYes Then
                Cursor.Current = Cursors.WaitCursor
            Else
                Return False
            End If
        End If

        '--- Impossibilité de facturer un acte de télémédecine sans utiliser ni la carte Vitale ni le service ADR
        If possedeUnActeDeTelemedecine() And Not vitale_presente Then
            ' These no-card flags stay set even if the user then cancels.
            facfse.ident.mode_sansVitale = True
            facfse.ident.fsesansvitale = True
            facfse.ident.mode_degrade = False
            If Not facfse.ident.avecAdr Then
                If MsgBox("Attention, facturation d'un acte de télémédecine sans utiliser ni la carte Vitale ni le service ADR" & vbNewLine &
                          "Etes vous certain de vouloir continuer ?", vbYesNo Or vbCritical) = vbNo Then
                    Return False
                End If
            End If
        End If

        'Controle facture 0 pour traitement facture 
        If encoursagrement = 1 And GetPrivateProfileint("general", "messagetp", 1, tcecini) And facfse.ident.mtdu > 0 And (Val(getCodeTiersPayant()) < 2 And Not fseEnrichie) Then
            MsgBox("Attention fse sans tiers payant !!!! ")
        End If

        controleprov = True
        controledef = False
        Cursor.Current = Cursors.WaitCursor
        'controles elements composant la fse
        Dim retourcontrole As Short
        retourcontrole = controlechampsfse()
        Cursor.Current = Cursors.WaitCursor
        ' Only a negative result stops here. Zero or positive goes on.
        If retourcontrole < 0 Then
            Cursor.Current = Cursors.Default
            Return False
        End If

        Dim droitscomps As String = ""
        Dim nocontratcompc As String = ""

        ' Both values are taken before any card reread, so the check near the end can tell whether
        ' the reread changed the complementary rights or contract.
        droitscomps = vbcartevitale.voirdroitscomp(benec, date_de_reference_AMC, facfse.ident.en_AME, Date.MinValue)
        nocontratcompc = vbcartevitale.nocontratcomp(benec, date_de_reference_AMC, facfse.ident.en_AME)

        Dim maj_amo As String
        Dim maj_amc As String
        Dim grilletps As String
        Dim grilletpc As String
        maj_amo = ""
        maj_amc = ""
        grilletps = ""
        grilletpc = ""

        If facfse.ident.mode_securisee Then
            ' Sauvegarde de la dernière carte lue.
            oldnum = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
            oldnompre = VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM)
            Cursor.Current = declare32.vbnormal

            If (VITALE_TYPE_LECTURE = 1 Or VITALE_TYPE_LECTURE = 2) AndAlso IsDate(datelecturevitale) Then
                'on imposait une "relecture" systematique de la carte vitale quand le type de lecture envisage etait la VITALE en mode light ou la TLA
                'on le fait afin de ne pas bricoler directement la structure de donnees vitale (VITALE.Fields...) dans le cas de la TLA qui s'occupe elle même de ses donnees et a besoin d'elles

                'attention , lire_carte_vitale modifiera la valeur de datelecturevitale
                'il ne faut donc pas mettre la condition pour lire dans l'instruction de lecture

                If IsDate(date_de_reference_AMO) Then
                    ' lire_carte_vitale changes datelecturevitale, so the test is done before the
                    ' read, never inside it.
                    If getDateLectureVitale(maj_amo) <> datelecturevitale Then
                        lire_carte_vitale(timer_vitale, dateFeuilleDeSoins, facfse.ident.mode_desynchro)
                    End If
                End If
                If IsDate(saisiefse(0).datesaisie) Then
                    ' A sheet entered before the last card read forces a fresh read.
                    If CDate(saisiefse(0).datesaisie) < datelecturevitale Then
                        lire_carte_vitale(timer_vitale, dateFeuilleDeSoins, facfse.ident.mode_desynchro)
                    End If
                End If
            End If

            If (facfse.ident.en_CMU Or facfse.ident.mutuelleforcee) Then
                maj_amc = vbcartevitale.nocontratcomp(benec, date_de_reference_AMC, facfse.ident.en_AME)
                If VITALE_TYPE_LECTURE = 0 Then
                    lire_carte_vitale(timer_vitale, dateFeuilleDeSoins, facfse.ident.mode_desynchro)
                End If
                'hack sinon je ne passe pas dans le if
                If VITALE_TYPE_LECTURE <> 2 Then
                    VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = maj_amc
                End If
            ElseIf (VITALE_TYPE_LECTURE = 0) Then
                'avoir lu la carte vitale n'a plus aucune incidence sur le bas volet...
                lire_carte_vitale(timer_vitale, dateFeuilleDeSoins, facfse.ident.mode_desynchro)
            End If
            ' After any reread, no card present means nothing can be signed.
            If Not vitale_presente Then
                Cursor.Current = Cursors.Default
                MsgBox("Problème de lecture de la carte VITALE. Relisez-la (Fonction F2) et confirmez l'enregistrement")
                oldnum = "99999999"
                oldnompre = ""
                Return False
            End If

            If oldnum <> VITALE.assure.Fields(VITALE_NUMERO_IMMAT) Or oldnompre <> VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) Then
                Cursor.Current = Cursors.Default
                MsgBox("La carte VITALE a été relue et le nom ou le prénom sont différents. Vérifiez les éléments et confirmez l'enregistrement")
                Return False
            End If

            ' Serial acts pass False to rech_date_AMO.
            If Not facfse.ident.actes_en_serie Then
                avecDroitscmu = True
            End If

            'CONTROLES AMO BLOC DE BAS
            'forclusion alerte
            If rech_date_AMO _
                        (date_de_reference_AMO _
                        , facfse.ident.datpres _
                        , facfse.ident.datfse _
                        , vbcartecps.typps _
                        , situcps(situec).Fields(13) _
                        , avecDroitscmu,
                        date_de_reference_AMO _
                        , dateforclos _
                        , VITALE.assure.Fields(VITALE_CODE_REGIME)) <> 1 Then
                ' If rech_date_AMO does not return 1, the AMO reference date is used as the
                ' forclusion date.
                dateforclos = date_de_reference_AMO
            End If
            'controle CMU sigle F+ sauf si soins proposes par les HOPITAUX btw cbv prend le dessus ...
            If (facfse.ident.topcmu = True) And (facfse.ident.en_CMU = False) And (cbvforcagecmu = False) Then
                If vbcartevitale.contratCMU140(benec, contcbv, facfse.ident.cc.modegestion, grilletps, grilletpc, dateforclos, "") = False Then
                    Cursor.Current = Cursors.Default
                    MsgBox("La carte VITALE a été relue et les droits CMU ont changé. Vérifiez les éléments et confirmez l'enregistrement")
                    widentct = False
                    facfse.ident.tpAmc_b = False
                    ' tpAmc_b was just set to False, so this always gives "N". The same holds for
                    ' tpamo below.
                    facfse.ident.tpcomp = IIf(facfse.ident.tpAmc_b, "O", "N")
                    facfse.ident.tpAmo_b = False
                    facfse.ident.tpamo = IIf(facfse.ident.tpAmo_b, "O", "N")
                    interface_librairie.majongpat()
                    razcontratcomp()
                    ' This number and an empty name make the same-patient prompt at the start of
                    ' the next call miss, so the next sheet is not treated as a repeat. The name
                    ' comparison cannot match, because the saved name always has a space in it.
                    oldnum = "99999999"
                    oldnompre = ""
                    Return False
                End If
            End If
            If (facfse.ident.topcmu = False) And Not (siforcageAMO("N") And facfse.ident.cc.modegestion = 1) And cbvcontratmodifie = False Then
                If vbcartevitale.contratCMU140(benec, contcbv, facfse.ident.cc.modegestion, grilletps, grilletpc, dateforclos, "") Then
                    ' The card reread and still yields a contract, so only codes 10, 11 and 30 are
                    ' accepted here, plus 31 unless repcomplementaireseparee is 6. Any other code
                    ' blocks the sheet.
                    If contcbv <> 10 And contcbv <> 11 And contcbv <> 30 And Not (contcbv = 31 And repcomplementaireseparee <> 6) Then
                        Cursor.Current = Cursors.Default
                        MsgBox("La carte VITALE a été relue et les droits CMU ont changé. Vérifiez les éléments et confirmez l'enregistrement")
                        oldnum = "99999999"
                        oldnompre = ""
                        Return False
                    End If
                End If
            End If
            ' 06/04/2017 SEFI Modif erreur 116
            If (droitscomps <> vbcartevitale.voirdroitscomp(benec, date_de_reference_AMC, facfse.ident.en_AME, Date.MinValue) Or nocontratcompc <> vbcartevitale.nocontratcomp(benec, date_de_reference_AMC, facfse.ident.en_AME)) And facfse.ident.top_m_b = False And facfse.ident.mutuelleforcee = False Then
                Cursor.Current = Cursors.Default
                MsgBox("La carte VITALE a été relue et les droits ont changé. Vérifiez les éléments et confirmez l'enregistrement")
                If vbcartevitale.voirdroitscomp(benec, date_de_reference_AMC, facfse.ident.en_AME, Date.MinValue) = "N" Then
                    facfse.ident.tpAmc_b = False
                    facfse.ident.tpcomp = "N"
                End If
                oldnum = "99999999"
                oldnompre = ""
                Return False
            End If
        End If

        'fin du controleben

        Return True
    End Function

End Module
