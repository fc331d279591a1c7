' Runs the complementary-part assistance or tarification through the FISISV_STS_* calls and
' carries its results into the invoice. STS_Tarification opens an input zone per FSE and sends
' card, practitioner, formatted FSE and parameter blocks, copying each one into STS_Entrees; it
' then reads the returned groups into STS_Resultats and sorts 3750 diagnostics into error and
' warning texts. STS_SauvegarderResultatsDansFacture copies amounts, formulas, forcing values and
' card data from those results into facfse and VITALE. It treats results above
' STS_NbResultatsAvantModif as later changes, such as those made by StockerOuRemplacerFormule.
' InsererStructuresManquantesEntree restores missing groups, each with a 3790 companion; the
' Effacer helpers zero amounts or neutralise groups by setting Type to 0; STS_ArchiverGroupes
' stores entries and results in the database. DRE_RectifAnnul separately builds and signs a
' cancelling copy of a transmitted stored DRE.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module STS
    ''' <summary>
    ''' Fallback values used when building groups 3730 and 3740 in STS_Tarification. DEFAUT_PMSS
    ''' replaces an empty PMSS parameter, and the others are passed as the default argument of
    ''' LireParametre or LireTarifStandard. The three _HM defaults are empty, so without a stored
    ''' parameter their 3740 fields are sent empty, because the padding step only runs on non-empty
    ''' text.
    ''' </summary>
    Public Const DEFAUT_PMSS As String = "294600"
    Public Const DEFAUT_DA As String = "1750"
    Public Const DEFAUT_DM As String = "1500"
    Public Const DEFAUT_CS As String = "2300"
    Public Const DEFAUT_MPC As String = "200"
    Public Const DEFAUT_MCS As String = "300"
    Public Const DEFAUT_MCC As String = "327"
    Public Const DEFAUT_MPC_HM As String = ""
    Public Const DEFAUT_MCS_HM As String = ""
    Public Const DEFAUT_MCC_HM As String = ""
    Public Const DEFAUT_ACTE_HP As String = "CS+MPC"

    ''' <summary>
    ''' Copy of every block sent to the input zone during the last STS_Tarification call, in send
    ''' order, parsed back into SSVBloc form. STS_ConserverEntree fills it from index 1, so index 0
    ''' stays unused and STS_NbEntrees is both the count and the upper bound. It accumulates over
    ''' all FSE iterations of one call and is read by InsererStructuresManquantesEntree and
    ''' STS_ArchiverGroupes.
    ''' </summary>
    Public STS_Entrees() As SSVBloc
    Public STS_NbEntrees As Integer
    ''' <summary>
    ''' Number of results present when the tarification finished, or after
    ''' InsererStructuresManquantesEntree rebuilt them. STS_SauvegarderResultatsDansFacture handles
    ''' results 1 to this count in its first pass. It treats anything above this count, such as the
    ''' pair appended by StockerOuRemplacerFormule, as a later change.
    ''' </summary>
    Public STS_NbResultatsAvantModif As Integer
    ''' <summary>
    ''' Motif of the last call, kept so that InsererStructuresManquantesEntree can rerun
    ''' STS_Tarification with the same motif.
    ''' </summary>
    Public STS_DernierMotifAppel As String
    ''' <summary>
    ''' Flags and texts are reset by each STS_Tarification call. Every STS_AjouterDiagnostic call,
    ''' and every returned 3750 whose code starts with 3 or 4, sets the error flag and appends a
    ''' "code : label" line. Other returned 3750 codes go to the warning pair.
    ''' </summary>
    Public STS_WarningRencontre As Boolean
    Public STS_ErreurRencontree As Boolean
    Public STS_LibelleWarningRencontre As String
    Public STS_LibelleErreurRencontree As String
    Public STS_AfficherChampFacultatifs As Boolean

    ''' <summary>
    ''' When True, EffacerTousForcagesAMC leaves every prestation's forcing list untouched.
    ''' </summary>
    Public b_test629_fonc_rev25 As Boolean

    ''' <summary>
    ''' Appends the parsed form of p's current buffer to STS_Entrees. The count is incremented
    ''' before ReDim Preserve, so the first entry lands at index 1 and the upper bound always equals
    ''' STS_NbEntrees. Callers invoke it right after sending the same buffer, which keeps
    ''' STS_Entrees in send order.
    ''' </summary>
    Public Sub STS_ConserverEntree(ByRef p As GroupeSV)
        STS_NbEntrees = STS_NbEntrees + 1
        ReDim Preserve STS_Entrees(STS_NbEntrees)
        STS_Entrees(STS_NbEntrees) = SSVBuffer2Bloc(p.Buffer)
    End Sub

    ''' <summary>
    ''' Builds and sends the input zone for each FSE, runs either the assistance call or the
    ''' tarification call, and gathers the results. Returns 1 after every FSE is processed or when
    ''' no act was entered, and 0 when no beneficiary is selected. Returns a formatting helper's
    ''' negative code on failure, or -1 when the FSE holds more than 500 groups. MotifAppel and
    ''' nopresta are ByRef, so the debug prompts below change the caller's values. Each FSE
    ''' iteration ends by opening the screen or by saving into the invoice.
    ''' </summary>
    Public Function STS_Tarification(ByRef AssistanceUniquement As Boolean, ByRef MotifAppel As String,
                                     ByRef nopresta As Integer, ByRef AvecEcranAssistance As Boolean) As Short
        Dim indice As Integer, tarif_standard As String
        Dim bloc As String
        Dim codeRetour As Integer, taux_da As String, taux_dm As String
        Dim p As New GroupeSV
        Dim temp As Boolean
        Dim Param1 As Boolean
        Dim retour As Short


        ' Initialisations des variables, si besoin
        ' Module STS - Initialisation des variables
        STS_NbResultats = 0
        ' Results are cleared only here, not per FSE, so groups returned for several FSEs pile up
        ' in STS_Resultats; index 0 stays unused.
        ReDim STS_Resultats(STS_NbResultats)

        ' Module STS - Initialisation des variables propres à ce module
        STS_NbEntrees = 0
        ReDim STS_Entrees(STS_NbEntrees)
        STS_DernierMotifAppel = MotifAppel             ' Conservation pour réaffectation au changement de facture
        ' The motif and prestation number are saved as received, before any debug prompt below
        ' replaces them.
        STS_DernierNoPresta = nopresta
        STS_ErreurRencontree = False                   ' Raz de l'erreur du STS
        STS_WarningRencontre = False                   ' Raz du warning du STS
        STS_LibelleErreurRencontree = ""
        STS_LibelleWarningRencontre = ""

        ' These group counters are reset once, before the FSE loop; the formatting helpers fill
        ' them and the 500-group check below reads their sum.
        nbgroup18xx = 0                                ' groupes 18xx
        nbgroup17101720 = 0                            ' groupes 17101720
        nbgroup1610 = 0                                ' groupes 1610
        nbgroup16201630 = 0                            ' groupes 16201630
        nbgroup2100 = 0                                ' groupes 2100
        nb17101720 = 0                                 ' nombre de 1710-1720 par FSE
        nbgroup18xx = 0                                ' nombre de 18xx

        controleprov = False                           ' Autorisation appels/SCOR provisoires
        controledef = True
        retour = 0
        Param1 = False
        ' nombrefse, tested next and used as the bound of the FSE loop, is read right after
        ' calcul_nombre_fse.
        calcul_nombre_fse(Param1)

        If nombrefse = 0 Then
            STS_AjouterDiagnostic("9TC2",
                                  "Vous devez saisir au moins un acte avant d'appeler l'assistance à la tarification de la part complémentaire.",
                                  "")
            ' With no FSE, a 9TC2 diagnostic is recorded and 1 is returned without calling the
            ' module. The caller can tell this case from a full run only through
            ' STS_ErreurRencontree and the 3750 result.
            retour = 1
            GoTo sortie
        End If

        ' Controle de la carte vitale
        If benec = 0 Then
            ' With no beneficiary selected (benec 0), the diagnostic is recorded and the screen
            ' may be opened to show it. The function returns 0, since retour still holds its
            ' initial value.
            STS_AjouterDiagnostic("9TC2",
                                  "Vous devez lire une carte Vitale ou choisir un patient avant d'appeler l'assistance à la tarification de la part complémentaire.",
                                  "")
            If AvecEcranAssistance Then interface_librairie.STS_OuvrirEcran()
            GoTo sortie
        End If

        ' Forcing values are cleared once, before any FSE is sent, except on prestations marked
        ' rembcompforce. New values come back through 2010 results when saving.
        EffacerTousForcagesAMC()

        ' Each FSE gets its own input zone. The zone is opened, then filled with practitioner,
        ' card and beneficiary blocks, the FSE's formatted groups and the parameter groups 3500 to
        ' 3740. A single tarification or assistance call follows.
        For indicefse = 1 To nombrefse
            ' indfsessv at -1 and an emptied fsessv mean that no formatted group exists yet. The
            ' send loop further down runs from 0 to indfsessv, so it sends nothing if the helpers
            ' add none.
            indfsessv = -1
            ReDim fsessv(0)

            codeRetour = FISISV_STS_CommencerZoneEntree()

            ' Bloc 10 : identification CPS
            If bloc1cps.FieldsCount > 0 Then
                ' Each optional block follows the same pattern: clear p, load the block's buffer,
                ' send it, then record it in STS_Entrees. Blocks with no fields are skipped.
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(bloc1cps)
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)

            End If

            ' Bloc 30 : Unites d'oeuvres
            If situcps(situec).FieldsCount > 0 Then
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(situcps(situec))
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            End If

            ' Bloc 10 :Identification premier beneficiaire
            If (VITALE.assure.FieldsCount > 0) And (Not (VITALE_NO_BLOC_ASSURE = 4)) Then
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(VITALE.assure)
                ' Field 3 of the insured block is trimmed before sending. The whole block is
                ' skipped when VITALE_NO_BLOC_ASSURE is 4.
                p(3) = Trim(p(3))

                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            End If

            ' Le bloc 40 Assure complementaire est rempli par le bloc 131 Assure complementaire
            ' de la carte Vitale 2.
            If (VITALE.assure.FieldsCount > 0) And ((VITALE_NO_BLOC_ASSURE = 40 And Not lecteurunquarante) Or (VITALE_NO_BLOC_ASSURE = 4)) Then
                ' Sent when the insured block has fields and either VITALE_NO_BLOC_ASSURE is 4, or
                ' it is 40 without lecteurunquarante. With 4, this block takes the place of the
                ' insured block skipped above; its content comes from assurecomp131, not from
                ' VITALE.assure.
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(assurecomp131)
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            End If

            If VITALE.amofamille.FieldsCount > 0 Then
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(VITALE.amofamille)
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            End If

            If VITALE.accidenttravail.FieldsCount > 0 Then
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(VITALE.accidenttravail)
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            End If
            ' Bloc 40 : second beneficiaire
            If VITALE.benef(benec).FieldsCount > 0 Then
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(VITALE.benef(benec))
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            End If


            ' Bloc 110 RAD : recuperation du droit d'opposition
            For indice = 1 To VITALE.cbenef(benec).nbperdamo
                ' The per-beneficiary lists are 1-based, with their count held in the matching nb
                ' field; a count of 0 skips the loop.
                If VITALE.cbenef(benec).perdamo(indice).FieldsCount > 0 Then
                    p.SupprimerChamps()
                    p.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).perdamo(indice))
                    codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                    STS_ConserverEntree(p)
                End If
            Next

            ' Bloc 350 : recuperation des periodes complementaires
            For indice = 1 To VITALE.cbenef(benec).nbpercc
                If VITALE.cbenef(benec).percc(indice).FieldsCount > 0 Then
                    p.SupprimerChamps()
                    p.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).percc(indice))
                    codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                    STS_ConserverEntree(p)
                End If
            Next

            '   Bloc 370 : recuperation des mutuelles specifiees par le SEAM
            For indice = 1 To VITALE.cbenef(benec).nbmutuelle
                If VITALE.cbenef(benec).mutuelle(indice).FieldsCount > 0 Then
                    p.SupprimerChamps()
                    p.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).mutuelle(indice))
                    codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                    STS_ConserverEntree(p)
                End If
            Next

            '   Bloc 810 : recuperation des donnees complementaires
            For indice = 1 To VITALE.cbenef(benec).nbdonneescomp
                If VITALE.cbenef(benec).donneescomp(indice).FieldsCount > 0 Then
                    p.SupprimerChamps()
                    p.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).donneescomp(indice))
                    codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                    STS_ConserverEntree(p)
                End If
            Next
            '   Bloc 121 : recuperation de la mutuelle  Ajout rv1.70
            For indice = 1 To VITALE.cbenef(benec).nbpermutuelle
                If VITALE.cbenef(benec).perdmut(indice).FieldsCount > 0 Then
                    p.SupprimerChamps()
                    p.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).perdmut(indice))
                    codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                    STS_ConserverEntree(p)
                End If
            Next
            '   Bloc 140 : recuperation du RUF
            If VITALE.cbenef(benec).rufcomp.FieldsCount > 0 Then
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).rufcomp)
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            End If

            temp = True
            ' This helper and the formatting helpers below report failure with a negative value.
            ' That value ends the whole call and skips the remaining FSEs.
            retour = mise_en_forme_debut_fse(temp)
            If retour < 0 Then GoTo sortie

            ' Counters and amounts shared with the line formatters and mef_1910 are reset for each
            ' FSE.
            noprest = 0
            montantf1910 = 0
            montantr1910 = 0
            montanta1910 = 0
            montantc1910 = 0
            montanttf1910 = 0
            cumulforfaitdentaire = 0

            ' Scans all 202 entry lines and keeps those whose coverage (ald and situation) equals
            ' the current FSE's couvfse entry, so each FSE only receives the acts of its own
            ' coverage.
            For indfse1 = 0 To 201
                If (saisiefse(indfse1).couvertureligne.ald = facfse.ident.couvfse(indicefse).ald) And (saisiefse(indfse1).couvertureligne.situation = facfse.ident.couvfse(indicefse).situation) Then

                    ' Per-line accumulators are reset before the matching line's invoiced
                    ' prestations are formatted.
                    wdenombrement = 0
                    wnombrez080 = 0
                    wmontZ1Z2 = 0
                    wcoefz1z2 = 0
                    wqteZ080 = 0
                    wmontZ080 = 0

                    If saisiefse(indfse1).prestasaisie <> "" Then
                        ' Boucle sur les prestation facturées
                        For indfse2 = 0 To 201
                            ' prestfac lists the line's invoiced prestations; the first index that
                            ' points at an empty presta ends the list.
                            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then
                                Exit For
                            End If

                            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then
                                ' CCAM prestations and the others go through different line
                                ' formatters, and each prestation then also goes through
                                ' mise_en_forme_ligne_fse_IDIK.
                                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
                                    temp = True
                                    retour = mise_en_forme_ligne_fse_CCAM(temp)
                                    If retour < 0 Then GoTo sortie
                                Else
                                    temp = True
                                    retour = mise_en_forme_ligne_fse_NGAP(temp)
                                    If retour < 0 Then GoTo sortie
                                End If

                                temp = True
                                retour = mise_en_forme_ligne_fse_IDIK(temp)
                                If retour < 0 Then GoTo sortie
                            End If
                        Next

                        ' Adds the number of groups needed for this line's 1710-1720 items, at
                        ' five items per group, rounded up. For example, 7 items give Int(11/5) =
                        ' 2, 5 items give 1, and 0 items give 0.
                        nbgroup17101720 = nbgroup17101720 + Int((nb17101720 + 4) / 5)
                    End If
                End If
            Next

            ' The invoice's total complementary amount reaches mef_1910 through montanttf1910.
            montanttf1910 = totalcompfac

            retour = mef_1910()
            If retour < 0 Then GoTo sortie

            temp = True
            retour = mef_3720(temp)
            If retour < 0 Then GoTo sortie

            ' Limit on formatted groups for one FSE. Going above 500 shows a message and returns
            ' -1 before the tarification call is made.
            If ((nbgroup1610 + nbgroup18xx + nbgroup16201630 + nbgroup17101720 + nbgroup2100) > 500) Then
                MsgBox(" Trop de données dans la FSE")
                retour = -1
                GoTo sortie
            End If

            ' Envoi du bloc FSE (1900 à 3700) vers le STS
            For indice = 0 To indfsessv

                ' Sends the groups that the formatting helpers accumulated in fsessv, in the order
                ' they were built, and records each one.
                p.Buffer = SSVBloc2Buffer(fsessv(indice))
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            Next

            'Génération du bloc 60
            If (Configuration1.Type = 60) Then

                ' Configuration1 is sent only when its type is 60; STS_ArchiverGroupes later
                ' stores entries of this type.
                p.SupprimerChamps()
                p.Buffer = SSVBloc2Buffer(Configuration1)
                codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
                STS_ConserverEntree(p)
            End If

            ' Bloc 3500 : informations organisme complémentaire du prescripteur
            p.SupprimerChamps()
            ' Group 3500 carries CaisseExecutant padded to three digits; for example, 7 becomes
            ' "007".
            p.TypeDeGroupe = 3500
            p.AjouterChamp(VB6.Format(CaisseExecutant, "000"))
            codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
            STS_ConserverEntree(p)

            ' Bloc 3700 : Options de Tiers Payant
            p.SupprimerChamps()
            p.TypeDeGroupe = 3700
            ' The first 3700 field is "1" when topcmu is set, when the module identity is "U", or
            ' when ACScontratTPI is non-empty together with tpcoordonne; otherwise it is "0". The
            ' second field is "O" or "N" depending on patientmedecinreferent.
            If ((facfse.ident.topcmu) Or (facfse.ident.STSidentModule = "U") Or (facfse.ident.ACScontratTPI <> "" And facfse.ident.tpcoordonne)) Then

                p.AjouterChamp("1")
            Else

                p.AjouterChamp("0")

            End If

            If (facfse.ident.patientmedecinreferent) Then
                p.AjouterChamp("O")
            Else
                p.AjouterChamp("N")
            End If
            codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
            STS_ConserverEntree(p)

            ' Bloc 3730 : PMSS
            p.SupprimerChamps()
            p.TypeDeGroupe = 3730
            ' The PMSS parameter is read with an empty default and replaced by DEFAUT_PMSS
            ' whenever the value read is empty.
            bloc = LireParametre(bdd, "PMSS", "")
            If Len(bloc) = 0 Then bloc = DEFAUT_PMSS
            p.AjouterChamp(bloc)
            codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
            STS_ConserverEntree(p)

            ' Bloc 3740 : Taux DA, DM, CS, MPC, MCS, MCC
            p.SupprimerChamps()
            p.TypeDeGroupe = 3740
            ' Group 3740 has nine fields in a fixed order: two rates padded to at least three
            ' digits, then seven tariffs padded to seven digits. For example, "2300" becomes
            ' "0002300". An empty value is sent as is, because formatting only runs on non-empty
            ' strings.
            taux_da = LireParametre(bdd, "TAUX_DA", DEFAUT_DA)
            If (taux_da <> "") Then taux_da = VB6.Format(taux_da, "000")
            p.AjouterChamp(taux_da)
            ' DM
            taux_dm = LireParametre(bdd, "TAUX_DM", DEFAUT_DM)
            If (taux_dm <> "") Then taux_dm = VB6.Format(taux_dm, "000")
            p.AjouterChamp(taux_dm)

            ' Tarifs standard
            tarif_standard = LireParametre(bdd, "VAL_CS", LireTarifStandard("CS", DEFAUT_CS))
            If tarif_standard <> "" Then tarif_standard = VB6.Format(tarif_standard, "0000000")
            p.AjouterChamp(tarif_standard)
            tarif_standard = LireParametre(bdd, "VAL_MPC", LireTarifStandard("MPC", DEFAUT_MPC))
            If tarif_standard <> "" Then tarif_standard = VB6.Format(tarif_standard, "0000000")
            p.AjouterChamp(tarif_standard)
            tarif_standard = LireParametre(bdd, "VAL_MCS", LireTarifStandard("MCS", DEFAUT_MCS))
            If tarif_standard <> "" Then tarif_standard = VB6.Format(tarif_standard, "0000000")
            p.AjouterChamp(tarif_standard)
            tarif_standard = LireParametre(bdd, "VAL_MCC", DEFAUT_MCC)
            If tarif_standard <> "" Then tarif_standard = VB6.Format(tarif_standard, "0000000")
            p.AjouterChamp(tarif_standard)
            tarif_standard = LireParametre(bdd, "VAL_MPC_HM", DEFAUT_MPC_HM)
            If tarif_standard <> "" Then tarif_standard = VB6.Format(tarif_standard, "0000000")
            p.AjouterChamp(tarif_standard)
            tarif_standard = LireParametre(bdd, "VAL_MCS_HM", DEFAUT_MCS_HM)
            If tarif_standard <> "" Then tarif_standard = VB6.Format(tarif_standard, "0000000")
            p.AjouterChamp(tarif_standard)
            tarif_standard = LireParametre(bdd, "VAL_MCC_HM", DEFAUT_MCC_HM)
            If tarif_standard <> "" Then tarif_standard = VB6.Format(tarif_standard, "0000000")
            p.AjouterChamp(tarif_standard)
            codeRetour = FISISV_STS_CompleterZoneEntree(p.Buffer, p.Taillebuffer)
            STS_ConserverEntree(p)

            ' Debug option: when the STSMotifAppel key of the FORCAGE_DEBUG section in tcecini is
            ' non-zero, the motif is typed in. Because MotifAppel is ByRef, the typed value also
            ' reaches the caller and is reused for later FSEs.
            If GetPrivateProfileint("FORCAGE_DEBUG", "STSMotifAppel", 0, tcecini) <> 0 Then
                If AssistanceUniquement Then
                    MotifAppel = InputBox("Entrez le motif d'appel de la fonction STS_Assistance : ", "TransCAM", MotifAppel)
                Else
                    MotifAppel = InputBox("Entrez le motif d'appel de la fonction STS_Tarification : ", "TransCAM", MotifAppel)
                End If
            End If

            ' Same debug override for the prestation number; Val turns non-numeric input into 0.
            If GetPrivateProfileint("FORCAGE_DEBUG", "STSNoPresta", 0, tcecini) <> 0 Then
                If AssistanceUniquement Then
                    nopresta = Val(InputBox("Entrez le numéro de prestation de la fonction STS_Assistance : ", "TransCAM", CType(nopresta, String)))
                Else
                    nopresta = Val(InputBox("Entrez le numéro de prestation de la fonction STS_Tarification : ", "TransCAM", CType(nopresta, String)))
                End If
            End If

            ' Only the assistance call takes the prestation number. TrapSSVError receives the code
            ' of whichever call ran.
            If AssistanceUniquement Then
                codeRetour = FISISV_STS_Assistance(MotifAppel, nopresta)
                Call TrapSSVError(codeRetour, 0, "STS_Assistance")
            Else
                codeRetour = FISISV_STS_Tarification(MotifAppel)
                Call TrapSSVError(codeRetour, 0, "STS_Tarification")
            End If


            ' On success, result structures are read by index, starting at 0, until
            ' FISISV_RecupStruct returns -4. Each read uses a fresh buffer of 10000 spaces, and
            ' the final -4 read stores nothing.
            If codeRetour = 0 Then
                indice = 0
                Do
                    bloc = New String(" "c, 10000)
                    codeRetour = FISISV_RecupStruct(indice, bloc, 10000)
                    indice = indice + 1
                    If (codeRetour <> -4) Then
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = SSVBuffer2Bloc(bloc)

                        ' For 3750 diagnostics, a code whose first character is 3 or 4 counts as
                        ' an error and any other as a warning. Field 2 holds the prestation number
                        ' and, when present, is appended through Val. For example, "4012",
                        ' "label", "003" gives "4012 : label (Prestation 3)".
                        If (STS_Resultats(STS_NbResultats).Type = 3750) Then
                            If (Left(STS_Resultats(STS_NbResultats).Fields(0), 1) = 3) Or (Left(STS_Resultats(STS_NbResultats).Fields(0), 1) = 4) Then
                                STS_ErreurRencontree = True
                                If (STS_Resultats(STS_NbResultats).Fields(2) = "") Then
                                    STS_LibelleErreurRencontree = STS_LibelleErreurRencontree & STS_Resultats(STS_NbResultats).Fields(0) & " : " & STS_Resultats(STS_NbResultats).Fields(1) & vbCrLf
                                Else
                                    STS_LibelleErreurRencontree = STS_LibelleErreurRencontree & STS_Resultats(STS_NbResultats).Fields(0) & " : " & STS_Resultats(STS_NbResultats).Fields(1) & " (Prestation " & Val(STS_Resultats(STS_NbResultats).Fields(2)) & ")" & vbCrLf
                                End If
                            Else
                                STS_WarningRencontre = True
                                If (STS_Resultats(STS_NbResultats).Fields(2) = "") Then
                                    STS_LibelleWarningRencontre = STS_LibelleWarningRencontre & STS_Resultats(STS_NbResultats).Fields(0) & " : " & STS_Resultats(STS_NbResultats).Fields(1) & vbCrLf
                                Else
                                    STS_LibelleWarningRencontre = STS_LibelleWarningRencontre & STS_Resultats(STS_NbResultats).Fields(0) & " : " & STS_Resultats(STS_NbResultats).Fields(1) & " (Prestation " & Val(STS_Resultats(STS_NbResultats).Fields(2)) & ")" & vbCrLf
                                End If
                            End If
                        End If
                    End If
                Loop Until codeRetour = -4

            Else
                ' A failed call records a 9TC3 diagnostic with the library's last error text, and
                ' no results are read.
                STS_AjouterDiagnostic("9TC3", Fisisv32.SSV_LibelleDerniereErreur, "")
            End If

            ' Everything up to this count is the module's own output, and later additions are
            ' recognised by lying above it. When the screen is requested, it is opened instead of
            ' saving into the invoice here.
            STS_NbResultatsAvantModif = STS_NbResultats
            If AvecEcranAssistance Then
                interface_librairie.STS_OuvrirEcran()
            Else
                STS_SauvegarderResultatsDansFacture()
            End If
        Next
        ' Reached only after every FSE has gone through; early exits jump to sortie with the value
        ' set before the jump.
        retour = 1
sortie:

        Return retour
    End Function

    ''' <summary>
    ''' Records a local diagnostic in the same shape the module returns. It always sets the error
    ''' flag and appends "code : label" to the error text, whatever the code. It also appends a 3750
    ''' result with the code, label and prestation number, so the screen and the archive treat it
    ''' like a returned diagnostic.
    ''' </summary>
    Public Sub STS_AjouterDiagnostic(ByRef Cod As String, ByRef lib_Renamed As String, ByRef nopresta As String)

        Dim p As New GroupeSV

        STS_ErreurRencontree = True
        STS_LibelleErreurRencontree = STS_LibelleErreurRencontree & Cod & " : " & lib_Renamed & vbCrLf
        STS_NbResultats = STS_NbResultats + 1
        ReDim Preserve STS_Resultats(STS_NbResultats)
        p.TypeDeGroupe = 3750
        p.AjouterChamp(Cod)
        p.AjouterChamp(lib_Renamed)
        p.AjouterChamp(nopresta)
        STS_Resultats(STS_NbResultats) = SSVBuffer2Bloc(p.Buffer)

    End Sub

    ''' <summary>
    ''' Writes results into facfse and VITALE in three passes. The first pass handles results 1 to
    ''' STS_NbResultatsAvantModif by type, the second handles results appended after that count (new
    ''' 3710 or 3720 formulas), and the third handles every 3760 formula choice. Because the second
    ''' pass runs after the first, a later formula replaces the one stored from the original
    ''' results.
    ''' </summary>
    Public Sub STS_SauvegarderResultatsDansFacture()
        Dim i As Integer, j As Integer, indice As Integer
        Dim formule As String
        Dim p As New GroupeSV
        Dim existe As Boolean
        ' These counters are locals that start at 0, so the first 107, 108 or 109 result is
        ' written to slot 1 of its 1-based card list, the next one to slot 2, and so on.
        Dim compteur, compteur_group, compteur_group_dec_enc As Short
        Dim indfse1, indfse2 As Short
        Dim numeropres As Integer

        For i = 1 To STS_NbResultatsAvantModif

            Select Case STS_Resultats(i).Type

                ' These types have no effect on the invoice here; 3760 is handled in the last
                ' pass.
                Case 0
                Case 1910

                Case 3715

                Case 3750

                Case 3760

                Case 3790

                Case 107

                    ' Only non-empty fields overwrite the card data, so a field the module leaves
                    ' empty keeps the value that was read.
                    compteur = compteur + 1
                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            VITALE.cbenef(benec).mutuelle(compteur).Fields(j) = STS_Resultats(i).Fields(j)
                        End If
                    Next

                Case 108
                    compteur_group_dec_enc = compteur_group_dec_enc + 1
                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            VITALE.cbenef(benec).perdmut(compteur_group_dec_enc).Fields(j) = STS_Resultats(i).Fields(j)
                        End If
                    Next

                Case 109
                    compteur_group = compteur_group + 1
                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            VITALE.cbenef(benec).donneescomp(compteur_group).Fields(j) = STS_Resultats(i).Fields(j)
                        End If
                    Next
                Case 111

                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            VITALE.cbenef(benec).rufcomp.Fields(j) = STS_Resultats(i).Fields(j)
                        End If
                    Next

                Case 1321
                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            If (j = 4) Then
                                ' Only field 4 matters. Its first character becomes piecejustif
                                ' when it is a digit from 0 to 4; any other value leaves
                                ' piecejustif unchanged.
                                formule = Left(STS_Resultats(i).Fields(j), 1)
                                If (formule >= "0") And (formule <= "4") Then
                                    If (facfse.ident.cc.piecejustif <> formule) Then facfse.ident.cc.piecejustif = formule
                                End If
                            End If
                        End If
                    Next

                Case 1330
                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            p.Buffer = SSVBloc2Buffer(STS_Resultats(i))
                            ' 1330 results are only shown through the debug display, once per
                            ' non-empty field; nothing is written to the invoice.
                            p.AfficherPourDebug("STS - Champ " & j + 1 & " à mettre a jour dans la facture", 0, "", 0)
                        End If
                    Next

                Case 1440
                    p.Buffer = SSVBloc2Buffer(STS_Resultats(i))


                Case 1450
                    ' The module identity and version replace the invoice values only when
                    ' non-empty. The identity is tested against "U" when group 3700 is built.
                    If STS_Resultats(i).Fields(0) <> "" Then facfse.ident.STSidentModule = STS_Resultats(i).Fields(0)
                    If STS_Resultats(i).Fields(1) <> "" Then facfse.ident.STSversionModule = STS_Resultats(i).Fields(1)



                ' The complementary amount is field 14 for 1610 and field 9 for 1620 and 1630, in
                ' hundredths; for example, "1250" becomes a rembcomp of 12.5. Field 0 is the
                ' prestation number, mapped through corr_prest(1, n) to the entry line and
                ' corr_prest(2, n) to its prestfac slot. The loop only acts when it reaches a
                ' non-empty amount field.
                Case 1610
                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            If j <> 0 Then
                                If j = 14 Then
                                    numeropres = CType(STS_Resultats(i).Fields(0), Integer)
                                    indfse1 = corr_prest(1, numeropres)
                                    indfse2 = corr_prest(2, numeropres)
                                    facfse.prest(saisiefse(corr_prest(1, numeropres)).prestfac(corr_prest(2, numeropres))).rembcomp = Val(STS_Resultats(i).Fields(14)) / 100
                                End If
                            End If
                        End If
                    Next

                Case 1620
                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            If j <> 0 Then
                                If j = 9 Then
                                    numeropres = CType(STS_Resultats(i).Fields(0), Integer)
                                    indfse1 = corr_prest(1, numeropres)
                                    indfse2 = corr_prest(2, numeropres)
                                    facfse.prest(saisiefse(corr_prest(1, numeropres)).prestfac(corr_prest(2, numeropres))).rembcomp = Val(STS_Resultats(i).Fields(9)) / 100
                                End If
                            End If
                        End If
                    Next
                Case 1630
                    For j = 0 To STS_Resultats(i).FieldsCount - 1
                        If Len(STS_Resultats(i).Fields(j)) > 0 Then
                            If j <> 0 Then
                                If j = 9 Then
                                    numeropres = CType(STS_Resultats(i).Fields(0), Integer)
                                    indfse1 = corr_prest(1, numeropres)
                                    indfse2 = corr_prest(2, numeropres)
                                    facfse.prest(saisiefse(corr_prest(1, numeropres)).prestfac(corr_prest(2, numeropres))).rembcomp = Val(STS_Resultats(i).Fields(9)) / 100
                                End If
                            End If
                        End If

                    Next

                Case 2010
                    ' A 2010 result carries a forcing value in field 1 for the prestation in field
                    ' 0. The value is added to that prestation's forcageAMC list unless it is
                    ' already there, following the same rule as AjouterForcageAMC.
                    If (Trim(STS_Resultats(i).Fields(1))) <> "" Then
                        numeropres = CType(STS_Resultats(i).Fields(0), Integer)
                        indfse1 = corr_prest(1, numeropres)
                        indfse2 = corr_prest(2, numeropres)

                        With facfse.prest(saisiefse(corr_prest(1, numeropres)).prestfac(corr_prest(2, numeropres)))
                            existe = False

                            For indice = 1 To .nbforcageAMC
                                If .forcageAMC(indice) = STS_Resultats(i).Fields(1) Then existe = True
                            Next

                            ' Ajout RV 1.71
                            If Not existe Then
                                .nbforcageAMC = .nbforcageAMC + 1
                                ReDim Preserve .forcageAMC(.nbforcageAMC)
                                .forcageAMC(.nbforcageAMC) = STS_Resultats(i).Fields(1)
                            End If
                            ' Fin Ajout
                        End With
                    End If
                Case 3710

                    ' The whole 3710 block is stored on the prestation, and a 3720 block on the
                    ' invoice. A later 3710 or 3720 for the same target overwrites it.
                    numeropres = CType(STS_Resultats(i).Fields(0), Integer)
                    facfse.prest(saisiefse(corr_prest(1, numeropres)).prestfac(corr_prest(2, numeropres))).FormuleSTSacte = STS_Resultats(i)
                Case 3720
                    facfse.ident.FormuleSTSfacture = STS_Resultats(i)
                Case Else

                    p.Buffer = SSVBloc2Buffer(STS_Resultats(i))
            End Select
        Next


        ' Modif 1.22
        For i = STS_NbResultatsAvantModif + 1 To STS_NbResultats
            Select Case STS_Resultats(i).Type
                Case 3710
                    ' For each appended 3710, the matching 3760 description is looked up. When one
                    ' is found, a 3715 label group is built from description fields 0 and 2. When
                    ' none matches, STS_RecupFormule returns a Type 0 block and the label keeps
                    ' its previous value.
                    numeropres = Val(STS_Resultats(i).Fields(0))
                    formule = STS_Resultats(i).Fields(1)
                    With facfse.prest(saisiefse(corr_prest(1, numeropres)).prestfac(corr_prest(2, numeropres)))
                        .FormuleSTSacte = STS_Resultats(i)

                        .DescFormuleSTSacte = STS_RecupFormule(numeropres, formule)
                        If .DescFormuleSTSacte.Type = 3760 Then
                            p.SupprimerChamps()
                            p.TypeDeGroupe = 3715
                            p.AjouterChamp(.DescFormuleSTSacte.Fields(0))
                            p.AjouterChamp(.DescFormuleSTSacte.Fields(2))
                            .LibFormuleSTSacte = SSVBuffer2Bloc(p.Buffer)
                        End If
                    End With
                Case 3720
                    ' For the invoice formula, field 0 holds the formula id and is looked up with
                    ' prestation 0. The 3725 label keeps only description field 2.
                    formule = STS_Resultats(i).Fields(0)
                    facfse.ident.FormuleSTSfacture = STS_Resultats(i)
                    facfse.ident.DescFormuleSTSfacture = STS_RecupFormule(0, formule)
                    If facfse.ident.DescFormuleSTSfacture.Type = 3760 Then
                        p.SupprimerChamps()
                        p.TypeDeGroupe = 3725
                        p.AjouterChamp(facfse.ident.DescFormuleSTSfacture.Fields(2))
                        facfse.ident.LibFormuleSTSfacture = SSVBuffer2Bloc(p.Buffer)
                    End If
            End Select
        Next
        ' Fin modif 1.22

        ' Modif 1.20 : sauvegarde des choix de formule du STS dans la facture
        ' Recherche des groupes 3760 uniquement (Résultats du STS)
        For i = 1 To STS_NbResultats
            ' Every 3760, whether original or appended, is offered to the invoice;
            ' STS_SauverChoixFormuleDansFacture skips formula ids that are already stored.
            If STS_Resultats(i).Type = 3760 Then
                STS_SauverChoixFormuleDansFacture(STS_Resultats(i))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Stores a 3760 formula choice on the invoice when field 0 is empty, or on the prestation
    ''' given by field 0 otherwise. Nothing is stored when a choice with the same formula id (field
    ''' 1) is already there. The lists are 1-based, with their count kept in the nb fields.
    ''' </summary>
    Public Sub STS_SauverChoixFormuleDansFacture(ByRef grp As SSVBloc)
        Dim idenpresta As Integer
        Dim identformule As String

        identformule = grp.Fields(1)
        If grp.Fields(0) = "" Then
            idenpresta = 0
        Else
            ' Val gives 0 for non-numeric text, which also routes such a choice to the invoice.
            idenpresta = Val(grp.Fields(0))
        End If

        ' Recherche si la formule est déjà stoquée dans la facture
        If STS_RechercherChoixFormuleDansFacture(idenpresta, identformule) = False Then
            '   on vérifie si l'enregistrement est déjà dans la facture 
            If idenpresta = 0 Then
                '       L'enregistrement est un choix du STS pour la facture
                With facfse.ident
                    .nbChoixFormuleSTSfacture = .nbChoixFormuleSTSfacture + 1
                    ReDim Preserve .ChoixFormuleSTSfacture(.nbChoixFormuleSTSfacture)
                    .ChoixFormuleSTSfacture(.nbChoixFormuleSTSfacture) = grp
                End With
            Else
                '   L'enregistrement est un choix du STS pour un acte de la facture
                With facfse.prest(saisiefse(corr_prest(1, idenpresta)).prestfac(corr_prest(2, idenpresta)))
                    .nbChoixFormuleSTSacte = .nbChoixFormuleSTSacte + 1
                    ReDim Preserve .ChoixFormuleSTSacte(.nbChoixFormuleSTSacte)
                    .ChoixFormuleSTSacte(.nbChoixFormuleSTSacte) = grp
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a 3760 with noformule in field 1 is already stored, either for the invoice
    ''' (nopresta 0) or for the prestation reached through corr_prest. Stored groups of other types
    ''' are ignored.
    ''' </summary>
    Public Function STS_RechercherChoixFormuleDansFacture(ByRef nopresta As Integer, ByRef noformule As String) As Boolean
        Dim i As Integer

        ' Test du nb de formules STS stockée dans la facture
        If (nopresta = 0) Then
            ' Recherche des choix de formule pour la facture
            With facfse.ident
                For i = 1 To .nbChoixFormuleSTSfacture
                    If .ChoixFormuleSTSfacture(i).Type = 3760 Then
                        If (.ChoixFormuleSTSfacture(i).Fields(1) = noformule) Then
                            STS_RechercherChoixFormuleDansFacture = True
                            Exit Function
                        End If
                    End If
                Next
            End With
        Else
            ' Recherche des choix de formule pour un acte de la facture
            With facfse.prest(saisiefse(corr_prest(1, nopresta)).prestfac(corr_prest(2, nopresta)))
                For i = 1 To .nbChoixFormuleSTSacte
                    If .ChoixFormuleSTSacte(i).Type = 3760 Then
                        If (.ChoixFormuleSTSacte(i).Fields(1) = noformule) Then
                            STS_RechercherChoixFormuleDansFacture = True
                            Exit Function
                        End If
                    End If
                Next
            End With
        End If

        STS_RechercherChoixFormuleDansFacture = False
    End Function

    ''' <summary>
    ''' Returns the 3760 result for the given prestation and formula id, or a new block of Type 0
    ''' when none matches; callers test the Type. The loop does not stop at the first match, so the
    ''' last matching result wins. Because Val of an empty field is 0, a 3760 with an empty or zero
    ''' field 0 matches nopresta 0.
    ''' </summary>
    Public Function STS_RecupFormule(ByRef nopresta As Integer, ByRef noformule As String) As SSVBloc
        Dim i As Integer

        STS_RecupFormule = New SSVBloc
        STS_RecupFormule.Type = 0

        For i = 1 To STS_NbResultats
            Select Case STS_Resultats(i).Type
                Case 3760
                    If ((STS_Resultats(i).Fields(0) = "" And nopresta = 0) Or
                        Val(STS_Resultats(i).Fields(0)) = nopresta) And
                        STS_Resultats(i).Fields(1) = noformule Then
                        STS_RecupFormule = STS_Resultats(i)
                    End If
            End Select
        Next
    End Function

    ' Rectification et Annulation
    Public Sub DRE_RectifAnnul()
        ' Interactive creation of a cancelling DRE. It asks for a stored DRE number and checks
        ' that the DRE is transmitted, is of invoice type 2, and that each 1321 group's convention
        ' allows cancellation. It then duplicates the DRE as degraded or secure, resets the copy's
        ' transmission state, marks its 1321 groups and signs it. A number of the wrong type or
        ' status loops back to the prompt, and an empty answer ends the loop.
        Dim idsaisie As String
        Dim fact As Integer, erreur As Integer
        Dim provig As DAO.Recordset, proimp As DAO.Recordset, prod551 As DAO.Recordset
        Dim interaction As Boolean, idfse As Integer
        Dim protypedre As String, iddenouveauprat As DAO.Recordset
        Dim bloc As New GroupeSV
        Dim modebase1 As Boolean
        Dim altnum As Integer
        Dim protitu As String = ""
        Dim proord As Short

        ' Row of the current practitioner; its noidentfac is compared with the DRE's creator.
        iddenouveauprat = bdd.OpenRecordset("select * from praticien where idps =" & identtableprat, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If MsgBox("ATTENTION : l'accès à cette fonction va effacer la facture en cours de saisie..." & vbCrLf _
                  & "Etes-vous sûr de vouloir continuer ?", vbCritical + vbQuestion + vbYesNo + vbDefaultButton2, "TransCAM") = vbYes Then

            ' The confirmation warns that the invoice being entered will be erased; initnoufds
            ' runs right after a Yes.
            Call initnoufds()

            interaction = False

            Do
                idsaisie = InputBox("Indiquez le numéro de DRE que vous souhaitez Annuler :", "TransCAM")
                '   fin de saisie
                If (idsaisie = "") Then Exit Do
                ' A non-numeric or zero number leaves the whole procedure at once instead of
                ' prompting again.
                If (Val(idsaisie) = 0) Then
                    MsgBox("ERREUR : Le numéro de DRE indiqué est incorrect...", vbExclamation, "TransCAM")
                    Exit Sub
                End If

                ' Recup DRE par son identifiant
                If Not provig Is Nothing Then provig.Close()
                ' The previous recordset is closed before it is reopened for the new number.
                provig = bdd.OpenRecordset("select * from stockage_des where sdes_code = " & Val(idsaisie), DAO.RecordsetTypeEnum.dbOpenDynaset)

                If provig.EOF Then
                    MsgBox("ERREUR : La DRE numéro " & Val(idsaisie) & " n'a pas été trouvée.", vbExclamation, "TransCAM")
                Else
                    If NullDonneZero(provig.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then idfse = NullDonneZero(provig.Fields("SDES_NO_FSE_ASSOCIEE")) Else idfse = CInt(idsaisie)

                    modebase1 = False

                    ' A DRE created by another practitioner can still be cancelled in
                    ' desynchronised mode. Yes sets modebase1, which later sets SDES_TYPE_FSE to
                    ' "D" on the copy; No ends the prompt loop.
                    If provig.Fields("sdes_ident_ps").Value <> iddenouveauprat.Fields("noidentfac").Value Then
                        If MsgBox("ATTENTION : Cette DRE a été créée par le praticien " & provig.Fields("sdes_ident_ps").Value & " (" & provig.Fields("sdes_nom_prat").Value & ")" & vbCrLf _
                                  & vbCrLf _
                                  & "Voulez-vous créer la DRE d'annulation en mode désynchronisé ?", vbCritical + vbYesNo + vbQuestion, "TransCAM") = vbNo Then Exit Do Else modebase1 = True
                    End If

                    ' Only type 2 invoices qualify, and they must already be transmitted unless
                    ' the DRE_RA_NE debug key is non-zero. A failed check shows a message and the
                    ' loop asks for another number.
                    If provig.Fields("sdes_type_facture").Value <> 2 Then
                        MsgBox("ERREUR : La facture numéro " & Val(idsaisie) & " n'est pas une DRE.", vbExclamation, "TransCAM")
                    ElseIf provig.Fields("sdes_transmise").Value = False And (GetPrivateProfileint("FORCAGE_DEBUG", "DRE_RA_NE", 0, tcecini) = 0) Then
                        MsgBox("ERREUR : La DRE numéro " & Val(idsaisie) & " n'a pas été transmise.", vbExclamation, "TransCAM")
                    Else
                        ' The D or S answer chooses the duplication routine. An empty answer ends
                        ' the loop; anything else shows an error and returns to the number prompt.
                        protypedre = UCase(InputBox("Voulez-vous générer cette DRE en dégradée (D) ou en sécurisée avec la carte patient (S) ?", "TransCAM"))
                        If protypedre <> "D" And protypedre <> "S" Then
                            If protypedre = "" Then Exit Do Else MsgBox("ERREUR : Vous devez saisir D pour dégradée ou S pour sécurisée.", vbExclamation, "TransCAM")
                        Else

                            ' Checks every unsigned stored group of the DRE. Each 1321 group must
                            ' map to a convention through recherche_OC_separee, which fills
                            ' altnum, and that convention's DREannul flag must not be "N". Any
                            ' failure closes the open recordsets and leaves the procedure.
                            prod551 = bdd.OpenRecordset("select * from stockage_fse where SFSE_SIGNEE = FALSe and SFSE_CODE_STOCK = " & Val(idsaisie), DAO.RecordsetTypeEnum.dbOpenDynaset)
                            Do Until prod551.EOF

                                bloc.Buffer = prod551.Fields("SFSE_SSVBLOC").Value

                                If bloc.TypeDeGroupe = 1321 Then
                                    ' A field 1 that starts with "00" is looked up without those
                                    ' two characters; for example, "0012345" becomes "12345".
                                    If Left(bloc(1), 2) = "00" Then
                                        If Not recherche_OC_separee(Right(bloc(1), Len(bloc(1)) - 2), "", "", "", "", "", "", protitu, altnum, proord) Then
                                            MsgBox("ERREUR : La convention PS-AMC n'a pas été trouvée, génération d'une DRE d'annulation impossible.", vbExclamation, "TransCAM")
                                            prod551.Close() : Exit Sub
                                        End If
                                    Else
                                        If Not recherche_OC_separee(bloc(1), "", "", "", "", "", "", protitu, altnum, proord) Then
                                            MsgBox("ERREUR : La convention PS-AMC n'a pas été trouvée, génération d'une DRE d'annulation impossible.", vbExclamation, "TransCAM")
                                            prod551.Close() : Exit Sub
                                        End If
                                    End If
                                    ' An altnum of 0 after a successful search is treated as no
                                    ' convention found.
                                    If altnum = 0 Then
                                        MsgBox("ERREUR : La convention PS-AMC n'a pas été trouvée, génération d'une DRE d'annulation impossible.", vbExclamation, "TransCAM")
                                        prod551.Close() : Exit Sub
                                    End If

                                    proimp = bdd.OpenRecordset("select * from mutuelles4 where numero = " & altnum & "", DAO.RecordsetTypeEnum.dbOpenDynaset)
                                    Select Case UCase(proimp.Fields("DREannul").Value)
                                        Case "N"
                                            MsgBox("ERREUR : La convention PS-AMC de l'organisme complémentaire '" & bloc(1) & "'" & vbCrLf _
                                                   & " n'autorise pas la création d'une DRE d'annulation.", vbExclamation, "TransCAM")
                                            proimp.Close() : prod551.Close() : Exit Sub

                                    End Select
                                    proimp.Close()
                                End If
                                prod551.MoveNext()
                            Loop
                            prod551.Close()

                            If protypedre = "D" Then
                                ' Both routines return the new stored invoice number; 0 means
                                ' nothing was created and ends the loop.
                                erreur = DupliquerStockageversdegrade(bdd, "stockage", CType(Val(idsaisie), Integer), True, False)
                            Else
                                erreur = DupliquerStockage(bdd, "stockage", CType(Val(idsaisie), Integer), True, False)
                            End If

                            fact = erreur

                            If fact = 0 Then Exit Do
                            ' Declining the confirmation deletes the copy that was just created.
                            If MsgBox("Confirmez-vous la création d'une DRE d'annulation de la DRE numéro " & Val(idsaisie) & " ?", vbQuestion + vbYesNo + vbDefaultButton2, "TransCAM") = vbNo Then SupprimerStockage(bdd, "stockage", fact) : Exit Sub

                            ' Creation de l'annulation
                            provig.Close()
                            provig = bdd.OpenRecordset("select * from stockage_des where sdes_code = " & fact, DAO.RecordsetTypeEnum.dbOpenDynaset)

                            ' Modif des datas
                            provig.Edit()
                            provig.Fields("sdes_fse_signee").Value = False
                            provig.Fields("sdes_regroup_lot").Value = ""
                            provig.Fields("sdes_no_lot").Value = 0
                            provig.Fields("sdes_trans_en_cours").Value = False
                            provig.Fields("sdes_trans_demandee").Value = False
                            provig.Fields("sdes_date_demande").Value = DBNull.Value
                            provig.Fields("sdes_transmise").Value = False
                            provig.Fields("sdes_date_trans").Value = DBNull.Value
                            provig.Fields("sdes_arl").Value = False
                            provig.Fields("sdes_date_arl").Value = DBNull.Value
                            provig.Fields("sdes_acceptee").Value = False
                            provig.Fields("sdes_transmise").Value = False
                            provig.Fields("sdes_annulee").Value = False
                            provig.Fields("sdes_ancien_no_lot").Value = DBNull.Value
                            provig.Fields("sdes_no_dre_associee").Value = 0
                            provig.Fields("sdes_no_facture_associee").Value = 0
                            If modebase1 Then provig.Fields("SDES_TYPE_FSE").Value = "D"
                            provig.Update(1)

                            ' Modif des datas des actes de l'annulation
                            provig.Close()
                            provig = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & fact, DAO.RecordsetTypeEnum.dbOpenDynaset)

                            Do Until provig.EOF

                                bloc.Buffer = provig.Fields("SFSE_SSVBLOC").Value

                                ' In each 1321 group of the copy, field 3 is blanked to 16 spaces
                                ' and field 4 keeps its first three characters with "2" as the
                                ' fourth; for example, "ABC1" becomes "ABC2". The buffer is
                                ' trimmed before it is stored.
                                If bloc.TypeDeGroupe = 1321 Then
                                    bloc(3) = New String(" "c, 16)
                                    bloc(4) = Left(bloc(4), 3) & "2"
                                    provig.Edit()
                                    provig.Fields("SFSE_SSVBLOC").Value = Trim(bloc.Buffer)
                                    provig.Update(1)
                                End If

                                provig.MoveNext()
                            Loop

                            ' Signature de la DRE
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                            System.Windows.Forms.Application.DoEvents()
                            ' The wait cursor and DoEvents let the cursor change show before
                            ' signing. A return of 0 means the copy exists but is not signed.
                            erreur = SignerFSEStockee(bdd, "stockage", fact)
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

                            If erreur = 0 Then
                                MsgBox("La DRE d'annulation numéro " & fact & " a été générée, mais elle n'a pas pu être signée.", vbInformation, "TransCAM")
                            Else
                                MsgBox("La DRE d'annulation numéro " & fact & " a été générée.", vbInformation, "TransCAM")
                            End If

                            ' A completed cancellation ends the prompt loop.
                            interaction = True
                        End If
                    End If
                End If
            Loop Until interaction
        End If
        ' provig is still Nothing when the first prompt was left empty, hence the test before
        ' closing it.
        If Not provig Is Nothing Then provig.Close()
        iddenouveauprat.Close()

    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the first result of type nogroupe whose field nochamp equals
    ''' nopresta by Val, or 0 when there is none. With nopresta 0, the first group of that type
    ''' matches whatever its field holds, so invoice-level and any-of-this-type lookups pass 0.
    ''' </summary>
    Public Function STS_RechercherPosition(ByRef tableau() As SSVBloc, ByRef nbtableau As Integer,
                                           ByRef nogroupe As Short, ByRef nopresta As Integer,
                                           ByRef nochamp As Short) As Integer
        Dim indice As Integer
        For indice = 1 To nbtableau
            If tableau(indice).Type = nogroupe Then
                If nopresta = 0 Then
                    STS_RechercherPosition = indice
                    Exit Function
                End If

                If Val(tableau(indice).Fields(nochamp)) = nopresta Then
                    STS_RechercherPosition = indice
                    Exit Function
                End If
            End If
        Next

        STS_RechercherPosition = 0

    End Function

    ''' <summary>
    ''' Same search, restricted to 3760 groups and also requiring field nochampformule to equal
    ''' noformule. With nopresta 0 any prestation matches; otherwise field nochamp must equal
    ''' nopresta.
    ''' </summary>
    Public Function STS_RechercherPositionFormule(ByRef tableau() As SSVBloc, ByRef nbtableau As Integer,
                                                  ByRef nopresta As Integer, ByRef nochamp As Short,
                                                  ByRef noformule As String, ByRef nochampformule As Short) As Integer
        Dim indice As Integer
        For indice = 1 To nbtableau
            If tableau(indice).Type = 3760 Then
                If nopresta = 0 And tableau(indice).Fields(nochampformule) = noformule Then
                    STS_RechercherPositionFormule = indice
                    Exit Function
                End If
                If Val(tableau(indice).Fields(nochamp)) = nopresta And tableau(indice).Fields(nochampformule) = noformule Then
                    STS_RechercherPositionFormule = indice
                    Exit Function
                End If
            End If
        Next

        STS_RechercherPositionFormule = 0

    End Function

    ''' <summary>
    ''' Builds a 3790 companion. Its first field is the field count through Str, which adds a
    ''' leading space for non-negative numbers, followed by one "ON" per field of bloc. For example,
    ''' a 3-field bloc gives " 3", "ON", "ON", "ON". InsererStructuresManquantesEntree appends one
    ''' right after each group it restores.
    ''' </summary>
    Public Function STS_Generer3790(ByRef bloc As SSVBloc) As SSVBloc
        Dim i As Integer
        Dim p As New GroupeSV

        p.TypeDeGroupe = 3790
        p.AjouterChamp(Str(bloc.FieldsCount))
        For i = 1 To bloc.FieldsCount
            p.AjouterChamp("ON")
        Next
        STS_Generer3790 = SSVBuffer2Bloc(p.Buffer)
    End Function

    ''' <summary>
    ''' Stores the invoice's formulas, selected STS entries and all live results in stockage_STS
    ''' under idfacture, with entries marked "E" and results marked "S". With On Error Resume Next,
    ''' a failing step is skipped and the rest still runs.
    ''' </summary>
    Public Sub STS_ArchiverGroupes(ByRef idfacture As Integer)
        Dim p As New GroupeSV
        On Error Resume Next
        Dim i, j As Integer
        Dim provig As DAO.Recordset

        ' Enabled unless the stockergroupes key of the STS section in tcecini is 0; the default of
        ' 1 applies when the key is absent.
        If (GetPrivateProfileint("STS", "stockergroupes", 1, tcecini) <> 0) Then
            ' The filter on SSTS_CODE 0 opens the table for adding rows; the rows read are not
            ' used.
            provig = bdd.OpenRecordset("select * from stockage_STS where SSTS_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' Récupération de la décomposition des prix pour la facture
            If (facfse.ident.FormuleSTSfacture.Type <> 0) Then
                provig.AddNew()
                provig.Fields("SSTS_CODE_STOCK").Value = idfacture
                provig.Fields("SSTS_TYPE").Value = "E"
                provig.Fields("SSTS_SSVBLOC").Value = SSVBloc2Buffer(facfse.ident.FormuleSTSfacture)
                provig.Update(1)
            End If

            ' Récupération de la décomposition des prix pour les prestations de la facture
            For i = 0 To 200
                ' Entry lines end at the first empty prestasaisie, and each line's prestfac list
                ' ends at the first 0. Only prestations with a stored 3710 (Type not 0) are saved.
                If (saisiefse(i).prestasaisie = "") Then Exit For

                For j = 0 To 200
                    If (saisiefse(i).prestfac(j) = 0) Then Exit For
                    If (facfse.prest(saisiefse(i).prestfac(j)).FormuleSTSacte.Type <> 0) Then
                        provig.AddNew()
                        provig.Fields("SSTS_CODE_STOCK").Value = idfacture
                        provig.Fields("SSTS_TYPE").Value = "E"
                        provig.Fields("SSTS_SSVBLOC").Value = SSVBloc2Buffer(facfse.prest(saisiefse(i).prestfac(j)).FormuleSTSacte)
                        provig.Update(1)
                    End If
                Next
            Next

            ' Récupération des entrées pour le STS
            For i = 1 To STS_NbEntrees
                ' Only parameter and configuration entries (60, 3500, 3700, 3730, 3770) are
                ' archived; card and FSE blocks are not.
                Select Case STS_Entrees(i).Type
                    Case 60, 3500, 3700, 3730, 3770
                        If (STS_Entrees(i).Type <> 0) Then
                            provig.AddNew()
                            provig.Fields("SSTS_CODE_STOCK").Value = idfacture
                            provig.Fields("SSTS_TYPE").Value = "E"
                            provig.Fields("SSTS_SSVBLOC").Value = SSVBloc2Buffer(STS_Entrees(i))
                            provig.Update(1)
                        End If
                End Select
            Next

            ' Récupération des résultats pour le STS
            For i = 1 To STS_NbResultats
                ' Results neutralised to Type 0, as EffacerAvantRecalcul does, are left out.
                If STS_Resultats(i).Type <> 0 Then
                    provig.AddNew()
                    provig.Fields("SSTS_CODE_STOCK").Value = idfacture
                    provig.Fields("SSTS_TYPE").Value = "S"
                    provig.Fields("SSTS_SSVBLOC").Value = SSVBloc2Buffer(STS_Resultats(i))
                    provig.Update(1)
                End If
            Next
            provig.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clears the forcing list of each prestation number from 1 to 201 through the corr_prest
    ''' mapping, except on prestations marked rembcompforce. Does nothing when b_test629_fonc_rev25
    ''' is set.
    ''' </summary>
    Public Sub EffacerTousForcagesAMC()

        If Not b_test629_fonc_rev25 Then
            Dim numeropres As Integer

            For numeropres = 1 To 201

                With facfse.prest(saisiefse(corr_prest(1, numeropres)).prestfac(corr_prest(2, numeropres)))
                    If Not .rembcompforce Then
                        .nbforcageAMC = 0
                        ReDim .forcageAMC(0)
                    End If
                End With
            Next
        End If

    End Sub

    ''' <summary>
    ''' Adds ValeurForcage to the forcing list only once. Unlike the other helpers, nopresta indexes
    ''' facfse.prest directly, without corr_prest.
    ''' </summary>
    Public Sub AjouterForcageAMC(ByRef nopresta As Short, ByRef ValeurForcage As String)
        Dim i As Integer, existe As Boolean

        With facfse.prest(nopresta)
            existe = False
            For i = 1 To .nbforcageAMC
                If .forcageAMC(i) = ValeurForcage Then existe = True
            Next

            If Not existe Then
                .nbforcageAMC = .nbforcageAMC + 1
                ReDim Preserve .forcageAMC(.nbforcageAMC)
                .forcageAMC(.nbforcageAMC) = ValeurForcage
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds STS_Resultats so that every structure the screen works on is present, each restored
    ''' group followed by a 3790 companion. It saves the current results, reruns the tarification
    ''' when no 1450 group exists, and puts the saved results back. It then adds missing
    ''' 1610/1620/1630/1910 groups from the entries, plus formula groups stored on prestations 1 to
    ''' nbActes - 1 and on the invoice. Finally it moves STS_NbResultatsAvantModif to the new count.
    ''' </summary>
    Public Sub InsererStructuresManquantesEntree(ByVal nbActes As Integer)
        Dim p As New GroupeSV
        Dim i, j, idacte As Integer
        Dim k As Integer
        Dim scan As Boolean
        Dim resultat() As SSVBloc
        Dim nbtampon As Integer

        ' Recuperation des résultats actuels
        nbtampon = 0
        ' The saved copy is 1-based like STS_Resultats, which is emptied before it is refilled.
        ReDim resultat(0)
        For i = 1 To STS_NbResultats
            nbtampon = nbtampon + 1
            ReDim Preserve resultat(nbtampon)
            resultat(nbtampon) = STS_Resultats(i)
        Next
        STS_NbResultats = 0
        ReDim STS_Resultats(0)

        scan = False
        ' Without a 1450 group, STS_Tarification runs again without the screen. That run resets
        ' and refills STS_Entrees and STS_Resultats and saves into the invoice; the saved results
        ' are then appended after the new ones.
        If STS_RechercherPosition(resultat, nbtampon, 1450, 0, 0) = 0 Then
            Call STS_Tarification(False, STS_DernierMotifAppel, 0, False)
            scan = True
        End If

        ' Parcours de tous les résultats pour conserver les groupes 1450 et 3750
        For i = 1 To nbtampon
            ' After a rerun, the old 3750 diagnostics are dropped so that only those of the new
            ' run remain.
            If scan And (resultat(i).Type = 3750) Then Continue For
            STS_NbResultats = STS_NbResultats + 1
            ReDim Preserve STS_Resultats(STS_NbResultats)
            STS_Resultats(STS_NbResultats) = resultat(i)
        Next

        ' Parcours de toutes les entrées du STS
        For i = 1 To STS_NbEntrees
            '   si dans le bloc d'entrée, il y a un bloc qui initialise une structure manquante ...
            '       Pour tous les blocs d'initialisations, 
            '       ils sont reperés par le fait que le 2ème champ soit "OF" et tous les autres "NN"
            '       si pas dedans, on le cree en adoptant la technique de résultat du STS. 
            Select Case STS_Entrees(i).Type
                Case 1610, 1620, 1630
                    ' An entry of these types is copied into the results only when no result of
                    ' the same type exists for its prestation (field 0). Its 3790 has "NN" for
                    ' every field, with "OF" at position 15 for 1610 and at position 11 for 1620
                    ' and 1630.
                    If STS_RechercherPosition(STS_Resultats, STS_NbResultats, CShort(STS_Entrees(i).Type), Val(STS_Entrees(i).Fields(0)), 0) <> 0 Then Continue For
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = STS_Entrees(i)
                    p.SupprimerChamps()
                    p.TypeDeGroupe = 3790
                    p.AjouterChamp(Str(STS_Entrees(i).FieldsCount))
                    For j = 1 To STS_Entrees(i).FieldsCount
                        p.AjouterChamp("NN")
                    Next

                    Select Case STS_Entrees(i).Type
                        Case 1610
                            p(15) = "OF"
                        Case 1620
                            p(11) = "OF"
                        Case 1630
                            p(11) = "OF"
                    End Select

                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = SSVBuffer2Bloc(p.Buffer)

                Case 1910
                    ' 1910 is restored only when no 1910 result exists at all; its 3790 marks
                    ' positions 5 and 6 with "OF".
                    If (STS_RechercherPosition(STS_Resultats, STS_NbResultats, CShort(STS_Entrees(i).Type), 0, 0) = 0) Then
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = STS_Entrees(i)
                        p.SupprimerChamps()
                        p.TypeDeGroupe = 3790
                        p.AjouterChamp(Str(STS_Entrees(i).FieldsCount))
                        For j = 1 To STS_Entrees(i).FieldsCount
                            p.AjouterChamp("NN")
                        Next

                        p(5) = "OF"
                        p(6) = "OF"
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = SSVBuffer2Bloc(p.Buffer)
                    End If
            End Select
        Next

        ' Parcours des blocs 
        For i = 1 To nbActes - 1

            ' Prestation numbers 1 to nbActes - 1 are mapped through corr_prest. Stored 3760
            ' choices missing from the results (same prestation and formula id) are appended, each
            ' with a 3790 from STS_Generer3790.
            idacte = i
            With facfse.prest(saisiefse(corr_prest(1, idacte)).prestfac(corr_prest(2, idacte)))

                ' 3760
                For k = 1 To .nbChoixFormuleSTSacte
                    If STS_RechercherPositionFormule(STS_Resultats, STS_NbResultats, idacte, 0, .ChoixFormuleSTSacte(k).Fields(1), 1) = 0 Then
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = .ChoixFormuleSTSacte(k)
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = STS_Generer3790(.ChoixFormuleSTSacte(k))
                    End If
                Next
            End With
        Next

        '   on insere les lignes 3760 si elles existent dans la prestation
        For i = 1 To nbActes - 1
            idacte = i
            With facfse.prest(saisiefse(corr_prest(1, idacte)).prestfac(corr_prest(2, idacte)))
                ' 3760
                If .DescFormuleSTSacte.Type = 3760 Then
                    ' The description, formula and label stored on the prestation are each
                    ' restored only when no result of that type exists for the prestation.
                    If STS_RechercherPosition(STS_Resultats, STS_NbResultats, 3760, idacte, 0) = 0 Then
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = .DescFormuleSTSacte
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = STS_Generer3790(.DescFormuleSTSacte)
                    End If
                End If
                ' 3710
                If .FormuleSTSacte.Type = 3710 Then
                    If STS_RechercherPosition(STS_Resultats, STS_NbResultats, 3710, idacte, 0) = 0 Then
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = .FormuleSTSacte
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = STS_Generer3790(.FormuleSTSacte)
                    End If
                End If
                '3715
                If .LibFormuleSTSacte.Type = 3715 Then
                    If STS_RechercherPosition(STS_Resultats, STS_NbResultats, 3715, idacte, 0) = 0 Then
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = .LibFormuleSTSacte
                        STS_NbResultats = STS_NbResultats + 1
                        ReDim Preserve STS_Resultats(STS_NbResultats)
                        STS_Resultats(STS_NbResultats) = STS_Generer3790(.LibFormuleSTSacte)
                    End If
                End If
            End With
        Next

        '   3760
        With facfse.ident
            For k = 1 To .nbChoixFormuleSTSfacture
                ' Invoice-level choices are searched with prestation 0, so a 3760 with the same
                ' formula id for any prestation counts as already present.
                If STS_RechercherPositionFormule(STS_Resultats, STS_NbResultats, 0, 0, .ChoixFormuleSTSfacture(k).Fields(1), 1) = 0 Then
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = .ChoixFormuleSTSfacture(k)
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = STS_Generer3790(.ChoixFormuleSTSfacture(k))
                End If
            Next
        End With

        '   3760
        With facfse.ident
            If .DescFormuleSTSfacture.Type = 3760 Then
                ' With prestation 0, any 3760 result counts as present, so the invoice description
                ' is only added when there is no 3760 at all.
                If STS_RechercherPosition(STS_Resultats, STS_NbResultats, 3760, 0, 0) = 0 Then
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = .DescFormuleSTSfacture
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = STS_Generer3790(.DescFormuleSTSfacture)
                End If
            End If

            ' 3720
            If .FormuleSTSfacture.Type = 3720 Then
                If STS_RechercherPosition(STS_Resultats, STS_NbResultats, 3720, 0, 0) = 0 Then
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = .FormuleSTSfacture
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = STS_Generer3790(.FormuleSTSfacture)
                End If
            End If

            ' 3725
            If .LibFormuleSTSfacture.Type = 3725 Then
                If STS_RechercherPosition(STS_Resultats, STS_NbResultats, 3725, 0, 0) = 0 Then
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = .LibFormuleSTSfacture
                    STS_NbResultats = STS_NbResultats + 1
                    ReDim Preserve STS_Resultats(STS_NbResultats)
                    STS_Resultats(STS_NbResultats) = STS_Generer3790(.LibFormuleSTSfacture)
                End If
            End If
        End With

        ' All results now count as original, so the next save reads them in its first pass.
        STS_NbResultatsAvantModif = STS_NbResultats
    End Sub


    'Les fonctions des formules
    Public Function StockerOuRemplacerFormule(ByVal nopresta As Integer, ByVal noformule As String) As Integer
        ' Selects formula noformule for a prestation, or for the invoice with 0, by writing a 3710
        ' or 3720 group built from its 3760 description plus a 3790 companion. Returns the 3760
        ' index, or 0 when the formula is not among the results. With no existing 3710/3720, the
        ' pair is appended at the end. With one holding another formula, it and the next slot are
        ' overwritten; with the same formula, nothing changes.
        Dim i, posresultat, positionformule As Integer
        Dim grp As New GroupeSV, p As New GroupeSV
        Dim identchamp, nbchamp As Short
        Dim modifencours As Boolean


        ' Recherche de la position dans STS_Resultats
        posresultat = 0
        positionformule = 0
        ' The last matching 3710/3720 and the last matching 3760 win. A 3760 with an empty field 0
        ' matches any nopresta.
        For i = 1 To STS_NbResultats
            Select Case STS_Resultats(i).Type
                Case 3710
                    If nopresta > 0 And Val(STS_Resultats(i).Fields(0)) = nopresta Then
                        posresultat = i
                    End If
                Case 3720
                    If nopresta = 0 Then
                        posresultat = i
                    End If
                Case 3760
                    If STS_Resultats(i).Fields(1) = noformule Then
                        If (STS_Resultats(i).Fields(0) = "") Or
                            (nopresta > 0 And Val(STS_Resultats(i).Fields(0)) = nopresta) Then
                            positionformule = i
                        End If
                    End If
            End Select
        Next

        ' Si la formule n'existe pas
        If (positionformule = 0) Then
            StockerOuRemplacerFormule = 0
            Exit Function
        End If

        ' Si le résultat n'existe pas, on doit le créer
        modifencours = False
        If (posresultat = 0) Then

            ' Modif 1.27
            STS_NbResultats = STS_NbResultats + 2
            ReDim Preserve STS_Resultats(STS_NbResultats)
            posresultat = STS_NbResultats - 1
            modifencours = True
        Else

            ' The formula id sits in field 0 of a 3720, and in field 1 of a 3710 after the
            ' prestation number.
            If STS_Resultats(posresultat).Fields(If(nopresta = 0, 0, 1)) <> noformule Then
                modifencours = True
            End If
        End If

        If modifencours Then
            ' Changing formula discards the complementary amounts and forcing values obtained with
            ' the previous one.
            Call EffacerMontantComplementaire(nopresta)

            Call EffacerForcagesAMC(nopresta)

            ' Création d'une nouvelle entrée avec la formule, en réinitialisant la différence
            If (nopresta = 0) Then
                ' The 3790 starts with an empty count field that is filled at the end, and each
                ' following flag matches one field of grp. The prestation number gets "NN"; the
                ' formula id and the item count get "ON".
                grp.TypeDeGroupe = 3720
                p.TypeDeGroupe = 3790
                p.AjouterChamp("")
                nbchamp = 0
            Else
                grp.TypeDeGroupe = 3710
                p.TypeDeGroupe = 3790
                p.AjouterChamp("")
                nbchamp = 0

                grp.AjouterChamp(Trim(nopresta))


                p.AjouterChamp("NN")
                nbchamp = nbchamp + 1
            End If

            grp.AjouterChamp(Trim(noformule))
            p.AjouterChamp("ON")
            nbchamp = nbchamp + 1

            ' Field 4 of the 3760 gives the number of four-field items that start at field 5.
            grp.AjouterChamp(Val(STS_Resultats(positionformule).Fields(4)))
            p.AjouterChamp("ON")
            nbchamp = nbchamp + 1

            ' The loop reads the first and last field of each item. With 2 items it runs up to 12
            ' and takes fields 5 and 8, then 9 and 12, because the extra 3 plus Next's 1 move on
            ' to the next item. The first field of each item gets "NN" and the last gets "OF".
            For identchamp = 5 To 4 + (Val(STS_Resultats(positionformule).Fields(4)) * 4)
                ' Modif 001
                grp.AjouterChamp(STS_Resultats(positionformule).Fields(identchamp))
                p.AjouterChamp("NN")
                nbchamp = nbchamp + 1
                identchamp = identchamp + 3
                ' Modif 005
                grp.AjouterChamp(STS_Resultats(positionformule).Fields(identchamp))
                p.AjouterChamp("OF")
                nbchamp = nbchamp + 1
            Next

            ' Modif 1.27
            STS_Resultats(posresultat) = SSVBuffer2Bloc(grp.Buffer)
            STS_Resultats(posresultat + 1) = SSVBuffer2Bloc(p.Buffer)
            ' nbchamp counts the flags after the count field. For a prestation with 2 items it is
            ' 1 + 1 + 1 + 4 = 7; for the invoice it is 6.
            STS_Resultats(posresultat + 1).Fields(0) = Trim(nbchamp)


        End If

        StockerOuRemplacerFormule = positionformule
    End Function

    ''' <summary>
    ''' Zeroes the amount fields that STS_SauvegarderResultatsDansFacture reads (field 14 of 1610,
    ''' field 9 of 1620 and 1630), so a later save sets rembcomp to 0. The change applies to the
    ''' first result of each type for the prestation; with nopresta 0, that is the first result of
    ''' each type.
    ''' </summary>
    Private Sub EffacerMontantComplementaire(ByRef nopresta As Integer)
        Dim posresultat As Integer
        posresultat = STS_RechercherPosition(STS_Resultats, STS_NbResultats, 1610, nopresta, 0)
        If posresultat > 0 Then
            STS_Resultats(posresultat).Fields(14) = 0
        End If

        posresultat = STS_RechercherPosition(STS_Resultats, STS_NbResultats, 1620, nopresta, 0)
        If posresultat > 0 Then
            STS_Resultats(posresultat).Fields(9) = 0
        End If

        posresultat = STS_RechercherPosition(STS_Resultats, STS_NbResultats, 1630, nopresta, 0)
        If posresultat > 0 Then
            STS_Resultats(posresultat).Fields(9) = 0
        End If

    End Sub

    'Traite le cas ou la formule du STS n'a pas renvoyé la différence
    'Dans ce cas, on efface le montant complémentaire obtenu avec les mutuelles
    Public Sub EffacerAvantRecalcul(ByRef nopresta As Integer)
        ' Setting a group's Type to 0 neutralises it: STS_SauvegarderResultatsDansFacture ignores
        ' it, STS_RechercherPosition no longer finds it, and STS_ArchiverGroupes does not store
        ' it.
        Dim posresultat As Integer
        ' At invoice level, only the three invoice formula blocks and the first 3720 result are
        ' neutralised; amounts and forcing values stay.
        If nopresta = 0 Then
            facfse.ident.FormuleSTSfacture.Type = 0
            facfse.ident.DescFormuleSTSfacture.Type = 0
            facfse.ident.LibFormuleSTSfacture.Type = 0
            posresultat = STS_RechercherPosition(STS_Resultats, STS_NbResultats, 3720, 0, 0)
            If posresultat > 0 Then
                STS_Resultats(posresultat).Type = 0
            End If
            Exit Sub
        End If
        ' effacement des informations de la formule STS
        With facfse.prest(saisiefse(corr_prest(1, nopresta)).prestfac(corr_prest(2, nopresta)))
            ' At prestation level, the forcing values, the stored complementary amount and its
            ' forced flag are also cleared. The result amounts and the prestation's 3710 are
            ' cleared after them.
            .FormuleSTSacte.Type = 0
            .DescFormuleSTSacte.Type = 0
            .LibFormuleSTSacte.Type = 0
            .nbforcageAMC = 0
            ReDim .forcageAMC(0)
            .rembcomp = 0
            .rembcompforce = False

            ' effacement du montant complémentaire et de la formule calculée par le STS du résulat STS
            Call EffacerMontantComplementaire(nopresta)
            posresultat = STS_RechercherPosition(STS_Resultats, STS_NbResultats, 3710, nopresta, 0)
            If posresultat > 0 Then
                STS_Resultats(posresultat).Type = 0
            End If
        End With
    End Sub
    ''' <summary>
    ''' Unlike EffacerTousForcagesAMC, this clears the list even when rembcompforce is set.
    ''' </summary>
    Private Sub EffacerForcagesAMC(ByRef nopresta As Integer)
        With facfse.prest(saisiefse(corr_prest(1, nopresta)).prestfac(corr_prest(2, nopresta)))
            .nbforcageAMC = 0
            ReDim .forcageAMC(0)
        End With
    End Sub

End Module
