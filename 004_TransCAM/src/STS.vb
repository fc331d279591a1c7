' Builds the input zone for the STS service from the card, practitioner and invoice data, calls
' the service through the FISISV_STS functions, and writes the result groups it returns back into
' facfse and VITALE. STS_Tarification drives the flow. It resets the module-level entry and result
' arrays. It pushes each group both to the service and, through STS_ConserverEntree, into
' STS_Entrees. It then collects the returned groups into STS_Resultats and either shows frmSTS or
' calls STS_SauvegarderResultatsDansFacture. Formula results and formula choices are tied to an
' act by mapping the prestation number through corr_prest and saisiefse. DRE_RectifAnnul
' separately duplicates a stored DRE, resets its status and signs it, while STS_ArchiverGroupes
' copies formulas, entries and results into stockage_STS.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module STS

    ''' <summary>
    ''' Fallback values for the tariff parameters sent in groups 3730 and 3740. PMSS replaces an
    ''' empty parameter afterwards, while DA, DM and MCC are passed as the default of LireParametre.
    ''' CS, MPC and MCS are the last link of a chain: parameter, then standard tariff, then this
    ''' constant.
    ''' </summary>
    Public Const DEFAUT_PMSS As String = "294600", DEFAUT_DA As String = "1750", DEFAUT_DM As String = "1500", DEFAUT_CS As String = "2300", DEFAUT_MPC As String = "200", DEFAUT_MCS As String = "300", DEFAUT_MCC As String = "327"
    Public Const DEFAUT_MPC_HM As String = "", DEFAUT_MCS_HM As String = "", DEFAUT_MCC_HM As String = ""
    Public Const DEFAUT_ACTE_HP As String = "CS+MPC"

    'Variables destinées à être utilisables par les consommateurs de la DLL
    Public STS_Entrees() As SSVBloc
    ''' <summary>
    ''' Holds the index of the last used slot in STS_Entrees, not a separate length. Slot 0 is left
    ''' empty because every append increments this count before storing.
    ''' </summary>
    Public STS_NbEntrees As Integer

    ''' <summary>
    ''' Result groups use the same 1-based layout as STS_Entrees. They are filled from the service
    ''' output and also by STS_AjouterDiagnostic.
    ''' </summary>
    Public STS_Resultats() As SSVBloc
    Public STS_NbResultats As Integer

    ''' <summary>
    ''' Number of results present when the service output was read.
    ''' STS_SauvegarderResultatsDansFacture applies entries up to this mark in its first pass and
    ''' treats anything appended after it as additional results.
    ''' </summary>
    Public STS_NbResultatsAvantModif As Integer

    ''' <summary>
    ''' Stored at the start of STS_Tarification, so this keeps the caller's values even when the
    ''' debug ini switches later replace MotifAppel or nopresta through an InputBox.
    ''' </summary>
    Public STS_DernierMotifAppel As String
    Public STS_DernierNoPresta As Integer

    ''' <summary>
    ''' Set by STS_Tarification from 3750 results and by STS_AjouterDiagnostic. The label strings
    ''' accumulate one "code : label" line per message, each ended by vbCrLf.
    ''' </summary>
    Public STS_WarningRencontre As Boolean
    Public STS_ErreurRencontree As Boolean
    Public STS_LibelleWarningRencontre As String
    Public STS_LibelleErreurRencontree As String

    Public STS_AnnulerDRErectif As Boolean
    Public STS_AfficherChampFacultatifs As Boolean



    ''' <summary>
    ''' One grid row describing a field of an STS group. The inline comments give the meaning of the
    ''' one-character codes used for display and modification.
    ''' </summary>
    Public Structure STS_DBGRID_ligne
        Public groupe As String             'Identifiant du groupe
        Public Champ As String              'Nom            du champ
        Public valeur As String             'Valeur (à sauvegarder directement)
        <VBFixedString(1)> Public Type As String           'Format de saisie
        Public longueurmax As Short         'Longueur maximale saisissable
        Public modifie As Boolean           'Ce champ a-t-il été modifié (False = modifications veront perdues en quittant ce champ)
        <VBFixedString(1)> Public affichage As String      'Type d'affichage ("A" = affichage obligatoire, "F" = affichage facultatif, "C" = affichage conditionnel, si dépendant d'un autre champ)
        <VBFixedString(1)> Public modification As String   'Type de modification "A" = modification obligatoirement, "F" = modification facultative
        Public nogroupe As Integer          'Numéro du groupe
        Public nochamp As Integer           'Numéro  du champ
        Public indexresultat As Integer     'Index dans les datas : 0 = saisie, -1 = dernier résultat du groupe, > 0 = résultat indexé (index = Numéro du champ contenant l'index du résultat à afficher)

    End Structure
    ''' <summary>
    ''' Wraps an array of rows together with the count of rows in use.
    ''' </summary>
    Public Structure STS_DBGRID_tableau
        Public ligne() As STS_DBGRID_ligne  'Tableau de lignes
        Public nbligne As Integer           'Nombre de lignes

    End Structure
    Public STS_facTAB As STS_DBGRID_tableau
    Public STS_patTAB As STS_DBGRID_tableau
    Public STS_formTAB As STS_DBGRID_tableau

    ''' <summary>
    ''' When True, EffacerTousForcagesAMC returns at once and keeps every AMC forcing value already
    ''' recorded on the acts.
    ''' </summary>
    Public b_test629_fonc_rev25 As Boolean

    'Enregistre le contenu d'un groupe maître dans le tableau d'entrées
    Public Sub STS_ConserverEntree(ByRef p As GroupeSV)

        ' Grows the array by one and writes into the new last slot, so STS_NbEntrees always equals
        ' the highest filled index. The group is converted to a bloc, so later edits to the reused
        ' GroupeSV do not alter the stored entry.
        STS_NbEntrees = STS_NbEntrees + 1
        ReDim Preserve STS_Entrees(STS_NbEntrees)
        STS_Entrees(STS_NbEntrees) = SSVBuffer2Bloc(p.Buffer)

    End Sub

    'fonctions appelables à partir de GAP à la transmission d'une fse
    Public Function STS_Tarification(ByRef AssistanceUniquement As Boolean, ByRef MotifAppel As String, ByRef nopresta As Integer, ByRef AvecEcranAssistance As Boolean) As Short


        Dim noacte As Integer, noacte2 As Integer, nbacte As Integer
        Dim ssv As String, nobenef As Integer, nobenef2 As Integer, fseencours As Short, nbfse As Short
        Dim i As Short
        Dim tmp As String, valeur As String, nomchamp As String
        Dim cr As Integer, gr As New GroupeSV, j As Integer, k As Integer, l As Integer, bl As Boolean, bl2 As Boolean, res As SSVBloc
        Dim BOL_TYPE_FSE As Boolean = False

        'On réinitialise les résultats et les entrées de l'assistance
        STS_NbResultats = 0
        ' ReDim to 0 keeps only the unused slot 0. Results and entries are reset once, before the
        ' FSE loop, so with several FSEs they accumulate across iterations.
        ReDim STS_Resultats(STS_NbResultats)
        STS_NbEntrees = 0
        ReDim STS_Entrees(STS_NbEntrees)
        STS_DernierMotifAppel = MotifAppel
        STS_DernierNoPresta = nopresta


        'On réinitialise les valeurs d'erreur & de warning
        STS_ErreurRencontree = False
        STS_WarningRencontre = False
        STS_LibelleErreurRencontree = ""
        STS_LibelleWarningRencontre = ""
        ' Group counters filled by the formatting helpers and checked against the 500 limit before
        ' the FSE groups are sent.
        nbgroup18xx = 0
        nbgroup17101720 = 0
        nbgroup1610 = 0
        nbgroup16201630 = 0
        nbgroup2100 = 0
        nb17101720 = 0
        nbgroup18xx = 0
        controleprov = False
        controledef = True


        'générer les fse demandées par l'utilisateur
        calcul_nombre_fse(BOL_TYPE_FSE)


        ' Checks are done in this order: no FSE to build first, then no beneficiary selected
        ' (benec = 0). Either case records a 9TC2 diagnostic through STS_AjouterDiagnostic, so
        ' STS_ErreurRencontree is set.
        If nombrefse = 0 Then
            Dim diag As String = "9TC2"
            Dim libelle As String = "Vous devez saisir au moins un acte avant d'appeler l'assistance à la tarification de la part complémentaire."
            Dim np As String = ""
            STS_AjouterDiagnostic(diag, libelle, np)
            Return 1
        ElseIf benec = 0 Then
            Dim diag As String = "9TC2"
            Dim libelle As String = "Vous devez lire une carte Vitale ou choisir un patient avant d'appeler l'assistance à la tarification de la part complémentaire."
            Dim np As String = ""
            STS_AjouterDiagnostic(diag, libelle, np)
            ' The screen is opened even though nothing was sent, so the user sees the diagnostic
            ' just added.
            If AvecEcranAssistance Then STS_OuvrirEcran()
        Else
            'On ré-autorise le calcul du forfait dentaire
            EffacerTousForcagesAMC()

            'pour chaque facture fse
            For indicefse = 1 To nombrefse
                ' indfsessv starts at -1, so when no FSE group is produced, the sending loop over
                ' fsessv after formatting runs zero times.
                indfsessv = -1
                ReDim fsessv(0)

                ' Opens a fresh input zone for this FSE. Every later
                ' FISISV_STS_CompleterZoneEntree call adds one group to it, and
                ' STS_ConserverEntree keeps the same group locally for archiving.
                cr = FISISV_STS_CommencerZoneEntree
                'IdentifiantPS
                If bloc1cps.FieldsCount > 0 Then
                    ' gr is reused for every group, so its fields are cleared before the next
                    ' buffer is loaded.
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(bloc1cps)
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                End If
                'SituationExercice
                If situcps(situec).FieldsCount > 0 Then
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(situcps(situec))
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                End If
                'Assuré principal
                If (VITALE.assure.FieldsCount > 0) And (VITALE_NO_BLOC_ASSURE <> 4) Then
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(VITALE.assure)
                    ' Field 3 is trimmed in the buffer before it is sent and archived.
                    gr(3) = Trim(gr(3))
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)

                    STS_ConserverEntree(gr)
                End If
                'Assuré complet
                If (VITALE.assure.FieldsCount > 0) And ((VITALE_NO_BLOC_ASSURE = 40 And Not lecteurunquarante) Or VITALE_NO_BLOC_ASSURE = 4) Then '131
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(assurecomp131)
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                End If
                'AMO ouvrant droits à la famille
                If VITALE.amofamille.FieldsCount > 0 Then
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(VITALE.amofamille)
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                End If
                'A T
                If VITALE.accidenttravail.FieldsCount > 0 Then
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(VITALE.accidenttravail)
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                End If
                'Bénéficiaire
                If VITALE.benef(benec).FieldsCount > 0 Then
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(VITALE.benef(benec))
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                End If

                'Couvertures uniques
                nbacte = VITALE.cbenef(benec).nbperdamo
                For noacte = 1 To nbacte
                    If VITALE.cbenef(benec).perdamo(noacte).FieldsCount > 0 Then
                        gr.SupprimerChamps()
                        gr.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).perdamo(noacte))
                        cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                        STS_ConserverEntree(gr)
                    End If
                Next

                'Couvertures complémentaires
                nbacte = VITALE.cbenef(benec).nbpercc
                For noacte = 1 To nbacte
                    If VITALE.cbenef(benec).percc(noacte).FieldsCount > 0 Then
                        gr.SupprimerChamps()
                        gr.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).percc(noacte))
                        cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                        STS_ConserverEntree(gr)
                    End If
                Next

                'Mutuelles
                nbacte = VITALE.cbenef(benec).nbmutuelle
                For noacte = 1 To nbacte
                    If VITALE.cbenef(benec).mutuelle(noacte).FieldsCount > 0 Then
                        gr.SupprimerChamps()
                        gr.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).mutuelle(noacte))
                        cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                        STS_ConserverEntree(gr)
                    End If
                Next

                'Données complémentaires
                nbacte = VITALE.cbenef(benec).nbdonneescomp
                For noacte = 1 To nbacte
                    If VITALE.cbenef(benec).donneescomp(noacte).FieldsCount > 0 Then
                        gr.SupprimerChamps()
                        gr.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).donneescomp(noacte))
                        cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                        STS_ConserverEntree(gr)
                    End If
                Next

                'Périodes des données complémentaires
                nbacte = VITALE.cbenef(benec).nbpermutuelle
                For noacte = 1 To nbacte
                    If VITALE.cbenef(benec).perdmut(noacte).FieldsCount > 0 Then
                        gr.SupprimerChamps()
                        gr.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).perdmut(noacte))
                        cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                        STS_ConserverEntree(gr)
                    End If
                Next

                'Régime outremer
                If VITALE.cbenef(benec).rufcomp.FieldsCount > 0 Then
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(VITALE.cbenef(benec).rufcomp)
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                End If

                'créer entête sv g 1320
                BOL_TYPE_FSE = True
                ' Writes the FSE header groups. A negative result aborts the whole call with that
                ' value.
                i = mise_en_forme_debut_fse(BOL_TYPE_FSE) 'mettre en forme début FSE
                If i < 0 Then Return i

                'retraiter les lignes acte (1xxx)
                noprest = 0
                ' Per-FSE totals are reset here because the line formatters add to them while acts
                ' are processed.
                montantf1910 = 0
                montantr1910 = 0
                montanta1910 = 0
                montantc1910 = 0
                montanttf1910 = 0
                cumulforfaitdentaire = 0
                For indfse1 = 0 To 201
                    'prendre en compte les lignes de la préfacture en fonction de la couverture (FedJur compris)
                    If (saisiefse(indfse1).couvertureligne.ald = facfse.ident.couvfse(indicefse).ald) And _
                        (saisiefse(indfse1).couvertureligne.situation = facfse.ident.couvfse(indicefse).situation) Then

                        wdenombrement = 0
                        wnombrez080 = 0
                        wmontZ1Z2 = 0
                        wcoefz1z2 = 0
                        wqteZ080 = 0
                        wmontZ080 = 0
                        'Il y a un acte dans la ligne considérée
                        If saisiefse(indfse1).prestasaisie <> "" Then
                            For indfse2 = 0 To 201
                                ' The prestfac list of a line ends at the first index that points
                                ' to an empty prestation.
                                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed = "" Then Exit For

                                'prendre les lignes de la facture fse concernées
                                If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).presta_Renamed <> "" Then
                                    ' Each act yields either a CCAM or an NGAP line, then an IDIK
                                    ' line. Any negative return stops the call at once, so no
                                    ' later FSE is sent.
                                    If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).prestaCCAM Then
                                        BOL_TYPE_FSE = True
                                        i = mise_en_forme_ligne_fse_CCAM(BOL_TYPE_FSE)
                                        If i < 0 Then Return i
                                    Else
                                        BOL_TYPE_FSE = True
                                        i = mise_en_forme_ligne_fse_NGAP(BOL_TYPE_FSE)
                                        If i < 0 Then Return i
                                    End If
                                    BOL_TYPE_FSE = True
                                    i = mise_en_forme_ligne_fse_IDIK(BOL_TYPE_FSE)
                                    If i < 0 Then Return i
                                End If

                            Next indfse2
                            ' Rounds up to blocks of five. With nb17101720 = 7, Int(11 / 5) = 2
                            ' groups. With 5, Int(9 / 5) = 1. With 0, nothing is added.
                            nbgroup17101720 = nbgroup17101720 + Int((nb17101720 + 4) / 5)
                        End If


                    End If
                Next indfse1
                ' The invoice's complementary total is copied here so mef_1910 can write it into
                ' the end-of-FSE group.
                montanttf1910 = totalcompfac
                i = mef_1910
                If i < 0 Then Return i
                BOL_TYPE_FSE = True
                i = mef_3720(BOL_TYPE_FSE)
                If i < 0 Then Return i
                'controle du nmbre de groupes avant ecriture
                If (nbgroup1610 + nbgroup18xx + nbgroup16201630 + nbgroup17101720 + nbgroup2100) > 500 Then
                    MsgBox(" Trop de données dans la FSE")
                    i = -1
                    Return i
                End If

                ' Sends the groups built by the formatting helpers, indices 0 through indfsessv,
                ' in the order they were produced.
                For j = 0 To indfsessv
                    gr.Buffer = SSVBloc2Buffer(fsessv(j))
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                Next j

                ' Ajout du paramètre "Cabinet en AC ou non" (dans le cadre de l'AC&CO)
                If Configuration1.Type = 60 Then
                    gr.SupprimerChamps()
                    gr.Buffer = SSVBloc2Buffer(Configuration1)
                    cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                    STS_ConserverEntree(gr)
                End If

                'Caisse d'appartenance
                gr.SupprimerChamps()
                ' Group 3500 carries CaisseExecutant padded to three digits, for example 7 becomes
                ' "007".
                gr.TypeDeGroupe = 3500
                gr.AjouterChamp(VB6.Format(CaisseExecutant, "000"))
                cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                STS_ConserverEntree(gr)

                gr.SupprimerChamps()
                gr.TypeDeGroupe = 3700

                ' And binds tighter than Or, so the flag is "1" when topcmu is set, or the module
                ' is "U", or there is a TPI contract together with tpcoordonne.
                If facfse.ident.topcmu Or facfse.ident.STSidentModule = "U" Or facfse.ident.ACScontratTPI <> "" And facfse.ident.tpcoordonne Then
                    gr.AjouterChamp("1")
                Else
                    gr.AjouterChamp("0")
                End If

                If facfse.ident.patientmedecinreferent Then
                    gr.AjouterChamp("O")
                Else
                    gr.AjouterChamp("N")
                End If

                cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                STS_ConserverEntree(gr)

                gr.SupprimerChamps()
                gr.TypeDeGroupe = 3730

                ' An empty PMSS parameter is replaced afterwards by DEFAUT_PMSS, and the value is
                ' sent unformatted.
                tmp = Mmain.LireParametre(bdd, "PMSS", "")
                If Len(tmp) = 0 Then tmp = DEFAUT_PMSS
                gr.AjouterChamp(tmp)
                cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                STS_ConserverEntree(gr)

                gr.SupprimerChamps()
                gr.TypeDeGroupe = 3740
                ' Group 3740 always carries nine fields in this order: DA, DM, CS, MPC, MCS, MCC,
                ' MPC_HM, MCS_HM, MCC_HM. Empty values are still appended so later fields keep
                ' their positions. DA and DM get at least three digits, for example "75" becomes
                ' "075", and "1750" stays as it is.
                tmp = Mmain.LireParametre(bdd, "TAUX_DA", DEFAUT_DA)
                If tmp <> "" Then tmp = VB6.Format(tmp, "000")
                gr.AjouterChamp(tmp)
                tmp = Mmain.LireParametre(bdd, "TAUX_DM", DEFAUT_DM)
                If tmp <> "" Then tmp = VB6.Format(tmp, "000")
                gr.AjouterChamp(tmp)

                tmp = Mmain.LireParametre(bdd, "VAL_CS", Mmain.LireTarifStandard("CS", DEFAUT_CS))
                ' Amounts are padded to seven digits, for example "2300" becomes "0002300".
                If tmp <> "" Then tmp = VB6.Format(tmp, "0000000")
                gr.AjouterChamp(tmp)
                tmp = Mmain.LireParametre(bdd, "VAL_MPC", Mmain.LireTarifStandard("MPC", DEFAUT_MPC))
                If tmp <> "" Then tmp = VB6.Format(tmp, "0000000")
                gr.AjouterChamp(tmp)
                tmp = Mmain.LireParametre(bdd, "VAL_MCS", Mmain.LireTarifStandard("MCS", DEFAUT_MCS))
                If tmp <> "" Then tmp = VB6.Format(tmp, "0000000")
                gr.AjouterChamp(tmp)
                tmp = Mmain.LireParametre(bdd, "VAL_MCC", DEFAUT_MCC)
                If tmp <> "" Then tmp = VB6.Format(tmp, "0000000")
                gr.AjouterChamp(tmp)

                ' The HM values have no default, so an unset parameter yields an empty field
                ' rather than a padded zero.
                tmp = Mmain.LireParametre(bdd, "VAL_MPC_HM", "")
                If tmp <> "" Then tmp = VB6.Format(tmp, "0000000")
                gr.AjouterChamp(tmp)
                tmp = Mmain.LireParametre(bdd, "VAL_MCS_HM", "")
                If tmp <> "" Then tmp = VB6.Format(tmp, "0000000")
                gr.AjouterChamp(tmp)
                tmp = Mmain.LireParametre(bdd, "VAL_MCC_HM", "")
                If tmp <> "" Then tmp = VB6.Format(tmp, "0000000")
                gr.AjouterChamp(tmp)
                cr = FISISV_STS_CompleterZoneEntree(gr.Buffer, gr.Taillebuffer)
                STS_ConserverEntree(gr)

                tmp = "FORCAGE_DEBUG"
                ' A nonzero STSMotifAppel key in the FORCAGE_DEBUG section of the ini lets the
                ' user edit the reason before the call. The module-level copy taken at the start
                ' is not updated.
                If GetPrivateProfileint(tmp, "STSMotifAppel", 0, tcecini) Then
                    If AssistanceUniquement Then
                        MotifAppel = InputBox("Entrez le motif d'appel de la fonction STS_Assistance : ", "TransCAM", MotifAppel)
                    Else
                        MotifAppel = InputBox("Entrez le motif d'appel de la fonction STS_Tarification : ", "TransCAM", MotifAppel)
                    End If
                End If

                tmp = "FORCAGE_DEBUG"
                ' Same override for the prestation number. Val turns non-numeric input into 0.
                If GetPrivateProfileint(tmp, "STSNoPresta", 0, tcecini) Then
                    If AssistanceUniquement Then
                        nopresta = Val(InputBox("Entrez le numéro de prestation de la fonction STS_Assistance : ", "TransCAM", nopresta))
                    Else
                        nopresta = Val(InputBox("Entrez le numéro de prestation de la fonction STS_Tarification : ", "TransCAM", nopresta))
                    End If
                End If

                'Appel de l'assistance !
                If AssistanceUniquement Then
                    cr = FISISV_STS_Assistance(MotifAppel, nopresta)
                    TrapSSVError(cr, 0, "STS_Assistance")
                Else
                    cr = FISISV_STS_Tarification(MotifAppel)
                    TrapSSVError(cr, 0, "STS_Tarification")
                End If

                ' Results are read by index from 0 until FISISV_RecupStruct returns -4. Each call
                ' gets a new 10,000-character buffer, and the -4 call itself adds nothing.
                If cr = 0 Then
                    'Récupération des résultats
                    j = 0
                    Do
                        ssv = Space(10000)
                        cr = FISISV_RecupStruct(j, ssv, 10000)
                        j = j + 1
                        If cr <> -4 Then
                            STS_NbResultats = STS_NbResultats + 1
                            ReDim Preserve STS_Resultats(STS_NbResultats)
                            STS_Resultats(STS_NbResultats) = SSVBuffer2Bloc(ssv)

                            'MAJ des valeurs erreurs rencontrées / warnings rencontrés pour l'affichage
                            If STS_Resultats(STS_NbResultats).Type = 3750 Then
                                ' A 3750 result whose code starts with 3 or 4 counts as an error;
                                ' any other code counts as a warning. A non-empty field 2 adds the
                                ' act number through Val, so "002" shows as "(Prestation 2)".
                                If Left(STS_Resultats(STS_NbResultats).Fields(0), 1) = 3 Or Left(STS_Resultats(STS_NbResultats).Fields(0), 1) = 4 Then
                                    'On a trouvé une erreur
                                    STS_ErreurRencontree = True
                                    If STS_Resultats(STS_NbResultats).Fields(2) = "" Then
                                        STS_LibelleErreurRencontree = STS_LibelleErreurRencontree & STS_Resultats(STS_NbResultats).Fields(0) & " : " & STS_Resultats(STS_NbResultats).Fields(1) & vbCrLf
                                    Else
                                        STS_LibelleErreurRencontree = STS_LibelleErreurRencontree & STS_Resultats(STS_NbResultats).Fields(0) & " : " & STS_Resultats(STS_NbResultats).Fields(1) & " (Prestation " & Val(STS_Resultats(STS_NbResultats).Fields(2)) & ")" & vbCrLf
                                    End If
                                Else
                                    'On a trouvé un warning
                                    STS_WarningRencontre = True
                                    If STS_Resultats(STS_NbResultats).Fields(2) = "" Then
                                        STS_LibelleWarningRencontre = STS_LibelleWarningRencontre & STS_Resultats(STS_NbResultats).Fields(0) & " : " & STS_Resultats(STS_NbResultats).Fields(1) & vbCrLf
                                    Else
                                        STS_LibelleWarningRencontre = STS_LibelleWarningRencontre & STS_Resultats(STS_NbResultats).Fields(0) & " : " & STS_Resultats(STS_NbResultats).Fields(1) & " (Prestation " & Val(STS_Resultats(STS_NbResultats).Fields(2)) & ")" & vbCrLf
                                    End If
                                End If
                            End If
                        End If
                    Loop Until cr = -4
                Else
                    ' When the service call fails, a 9TC3 diagnostic carrying the last SSV error
                    ' label is recorded instead of results.
                    STS_AjouterDiagnostic("9TC3", SSV_LibelleDerniereErreur, "")
                End If

                ' Marks the boundary used by STS_SauvegarderResultatsDansFacture. Anything
                ' appended after this point is handled by its second pass.
                STS_NbResultatsAvantModif = STS_NbResultats

                ' With the screen, the results are left for the user. Without it, they are applied
                ' to the invoice immediately.
                If AvecEcranAssistance Then
                    STS_OuvrirEcran()
                Else
                    STS_SauvegarderResultatsDansFacture()
                End If

            Next indicefse
            ' Reached only when no FSE aborted, and it is the value returned.
            i = 1

        End If

        Return i

    End Function

    ''' <summary>
    ''' Shows frmSTS modally with the default cursor, then restores whatever cursor the caller had,
    ''' for example a wait cursor during transmission.
    ''' </summary>
    Public Sub STS_OuvrirEcran()

        Dim PointeurSauvegarde As Cursor

        PointeurSauvegarde = Cursor.Current
        Cursor.Current = Cursors.Default

        frmSTS.ShowDialog()

        Cursor.Current = PointeurSauvegarde

    End Sub

    ''' <summary>
    ''' Records an error message as a 3750 result laid out like the service's own messages: code,
    ''' label, then prestation number. It also appends the message to STS_LibelleErreurRencontree
    ''' and sets STS_ErreurRencontree. A diagnostic added after STS_NbResultatsAvantModif was set
    ''' falls outside the first pass of STS_SauvegarderResultatsDansFacture.
    ''' </summary>
    Public Sub STS_AjouterDiagnostic(ByRef Cod As String, ByRef lib_Renamed As String, ByRef nopresta As String)

        Dim grp As New GroupeSV
        STS_ErreurRencontree = True
        STS_LibelleErreurRencontree = STS_LibelleErreurRencontree & Cod & " : " & lib_Renamed & vbCrLf
        STS_NbResultats = STS_NbResultats + 1
        ReDim Preserve STS_Resultats(STS_NbResultats)
        grp.TypeDeGroupe = 3750
        grp.AjouterChamp(Cod)
        grp.AjouterChamp(lib_Renamed)
        grp.AjouterChamp(nopresta)
        STS_Resultats(STS_NbResultats) = SSVBuffer2Bloc(grp.Buffer)

    End Sub

    ''' <summary>
    ''' Applies the service results to VITALE and facfse in three passes. The first covers results
    ''' up to STS_NbResultatsAvantModif. The second covers 3710/3720 results appended after that
    ''' mark. The third covers every 3760 formula choice.
    ''' </summary>
    Public Sub STS_SauvegarderResultatsDansFacture()

        Dim gr As New GroupeSV, i As Integer, v As Integer, tmp As String, nbixo As Short, nbixp As Short, idc As Integer, noacte As Integer, nbacte As Integer, ler As Boolean, noacte2 As Integer, pres As Integer, pres2 As Integer, champ As Integer, champ2 As Integer, j As Integer, nouveau As Boolean, k As Integer
        Dim idixo As Integer, idixp As Integer

        ' These counters pair results with coverage slots by order. The second 107 result fills
        ' mutuelle(2), the first 108 fills perdmut(1), and so on.
        nbixo = 0
        nbixp = 0
        idc = 0

        For i = 1 To STS_NbResultatsAvantModif
            'MAJ de la facture
            Select Case STS_Resultats(i).Type

                Case 107
                    'Complémentaire obligatoire
                    nbixo = nbixo + 1
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        ' Only non-empty returned fields overwrite the card data. An empty field
                        ' keeps the value already read from the card.
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            VITALE.cbenef(benec).mutuelle(nbixo).Fields(v) = STS_Resultats(i).Fields(v)
                        End If
                    Next v

                Case 108
                    'Période de validité complémentaire obligatoire
                    nbixp = nbixp + 1
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            VITALE.cbenef(benec).perdmut(nbixp).Fields(v) = STS_Resultats(i).Fields(v)
                        End If
                    Next v

                Case 109
                    'Données complémentaires lecture seule
                    idc = idc + 1
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            VITALE.cbenef(benec).donneescomp(idc).Fields(v) = STS_Resultats(i).Fields(v)
                        End If
                    Next v

                Case 111
                    'RUF complémentaire
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            VITALE.cbenef(benec).rufcomp.Fields(v) = STS_Resultats(i).Fields(v)
                        End If
                    Next v

                Case 1321
                    'Justificatif
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            Select Case v
                                ' Only field 4 is used. Its first character, when between "0" and
                                ' "4", becomes piecejustif, so "3..." sets it to "3".
                                Case 4
                                    '0 à 4
                                    tmp = Left(STS_Resultats(i).Fields(v), 1)
                                    If tmp >= "0" And tmp <= "4" And facfse.ident.cc.piecejustif <> tmp Then facfse.ident.cc.piecejustif = tmp
                            End Select
                        End If
                    Next v

                Case 1330
                    'Données complémentaires CCAM
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            Select Case v
                                Case Else
                                    ' CCAM complementary data is only shown through the debug
                                    ' display, one call per non-empty field. Nothing is written to
                                    ' the invoice.
                                    gr.Buffer = SSVBloc2Buffer(STS_Resultats(i))
                                    gr.AfficherPourDebug("STS - Champ " & v + 1 & " à mettre a jour dans la facture", 0, "", 0)
                            End Select
                        End If
                    Next v

                Case 1440
                    'Rejet secondaire
                    gr.Buffer = SSVBloc2Buffer(STS_Resultats(i))

                ' Module identity and version are copied only when non-empty. STS_Tarification
                ' reads STSidentModule = "U" in the next 3700 group.
                Case 1450
                    'Paramètre version STS
                    If STS_Resultats(i).Fields(0) <> "" Then facfse.ident.STSidentModule = STS_Resultats(i).Fields(0)
                    If STS_Resultats(i).Fields(1) <> "" Then facfse.ident.STSversionModule = STS_Resultats(i).Fields(1)

                Case 1610
                    'Réponse à la demande de complément tarifaire 1ère partie
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            Select Case v
                                Case 0
                                    '0 à 14 champ activite
                                Case 14
                                    ' Field 0 is the prestation number. corr_prest(1, pres) gives
                                    ' the input line and corr_prest(2, pres) the index in its
                                    ' prestfac list, which together lead to the invoice act.
                                    pres = STS_Resultats(i).Fields(0)
                                    idixo = corr_prest(1, pres) : idixp = corr_prest(2, pres)

                                    'montant total par ligne acte Ngap
                                    facfse.prest(saisiefse(corr_prest(1, pres)).prestfac(corr_prest(2, pres))).rembcomp = (Val(STS_Resultats(i).Fields(14))) / 100
                                Case Else
                            End Select
                        End If
                    Next v

                Case 1620
                    'Réponse à la demande de complément tarifaire 2ème partie
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            Select Case v
                                Case 0
                                    '0 à 8 champ activite
                                Case 9
                                    ' Same mapping as for 1610, except the amount sits in field 9
                                    ' and is read only when that field is non-empty.
                                    pres = STS_Resultats(i).Fields(0)
                                    idixo = corr_prest(1, pres) : idixp = corr_prest(2, pres)
                                    'montant total par ligne acte ccam
                                    facfse.prest(saisiefse(corr_prest(1, pres)).prestfac(corr_prest(2, pres))).rembcomp = (Val(STS_Resultats(i).Fields(9))) / 100
                                Case Else
                            End Select
                        End If
                    Next v

                Case 1630
                    'Réponse à la demande de complément tarifaire 3ème partie
                    For v = 0 To (STS_Resultats(i).FieldsCount - 1)
                        If Len(STS_Resultats(i).Fields(v)) > 0 Then
                            Select Case v
                                Case 0
                                    '0 à 8 champs activite
                                Case 9
                                    ' Same handling as for 1620: field 9 holds the amount in
                                    ' hundredths for the act found through corr_prest.
                                    pres = STS_Resultats(i).Fields(0)
                                    idixo = corr_prest(1, pres) : idixp = corr_prest(2, pres)
                                    'montant total par ligne acte ccam
                                    facfse.prest(saisiefse(corr_prest(1, pres)).prestfac(corr_prest(2, pres))).rembcomp = (Val(STS_Resultats(i).Fields(9))) / 100
                                Case Else
                            End Select
                        End If
                    Next v

                Case 1910
                    'Fin fse
                    'traitement effectue

                Case 2010
                    'Forçage AMC sur un acte
                    If Trim(STS_Resultats(i).Fields(1)) <> "" Then
                        ' Adds the forcing value in field 1 to the act's list unless it is already
                        ' there. Here nouveau = True means "already present", which prevents a
                        ' duplicate.
                        pres = STS_Resultats(i).Fields(0)
                        idixo = corr_prest(1, pres) : idixp = corr_prest(2, pres)
                        noacte2 = saisiefse(corr_prest(1, pres)).prestfac(corr_prest(2, pres))
                        nouveau = False
                        For j = 1 To facfse.prest(noacte2).nbforcageAMC
                            If (facfse.prest(noacte2).forcageAMC(j) = STS_Resultats(i).Fields(1)) Then
                                nouveau = True
                            End If
                        Next j
                        If (nouveau = False) Then
                            ' Ajout du nouveau connecteur
                            facfse.prest(noacte2).nbforcageAMC = facfse.prest(noacte2).nbforcageAMC + 1
                            ' The list is 1-based and grows by one, so nbforcageAMC equals its
                            ' last index.
                            ReDim Preserve facfse.prest(noacte2).forcageAMC(facfse.prest(noacte2).nbforcageAMC)
                            facfse.prest(noacte2).forcageAMC(facfse.prest(noacte2).nbforcageAMC) = STS_Resultats(i).Fields(1)
                        End If
                    End If

                ' The act's formula result is stored as a whole bloc and later archived by
                ' STS_ArchiverGroupes.
                Case 3710
                    'Résultat par formule (TYPE è à définir) acte
                    pres = STS_Resultats(i).Fields(0)
                    noacte2 = saisiefse(corr_prest(1, pres)).prestfac(corr_prest(2, pres))
                    facfse.prest(noacte2).FormuleSTSacte = STS_Resultats(i)

                Case 3715

                Case 3720
                    'Résultat par formule (TYPE è à définir) fse
                    facfse.ident.FormuleSTSfacture = STS_Resultats(i)

                ' These types are read elsewhere: messages by STS_Tarification, choices by the
                ' third pass below. They are skipped here.
                Case 3750, 3760, 3790, 0
                Case Else
                    gr.Buffer = SSVBloc2Buffer(STS_Resultats(i))

            End Select

        Next i

        'Second tour pour les résultats additionnels
        For i = (STS_NbResultatsAvantModif + 1) To STS_NbResultats
            Select Case STS_Resultats(i).Type
                Case 3710
                    'Résultat par formule (TYPE è à définir) acte
                    pres = Val(STS_Resultats(i).Fields(0))
                    tmp = STS_Resultats(i).Fields(1)
                    noacte2 = saisiefse(corr_prest(1, pres)).prestfac(corr_prest(2, pres))
                    facfse.prest(noacte2).FormuleSTSacte = STS_Resultats(i)
                    facfse.prest(noacte2).DescFormuleSTSacte = STS_RecupFormule(pres, tmp)
                    If facfse.prest(noacte2).DescFormuleSTSacte.Type = 3760 Then
                        gr.SupprimerChamps()
                        gr.TypeDeGroupe = 3715
                        ' The 3715 label keeps fields 0 and 2 of the matching 3760 bloc. The 3725
                        ' label below keeps only field 2.
                        gr.AjouterChamp(facfse.prest(noacte2).DescFormuleSTSacte.Fields(0))
                        gr.AjouterChamp(facfse.prest(noacte2).DescFormuleSTSacte.Fields(2))
                        facfse.prest(noacte2).LibFormuleSTSacte = SSVBuffer2Bloc(gr.Buffer)
                    End If

                Case 3720
                    'Résultat par formule (TYPE è à définir) fse
                    tmp = STS_Resultats(i).Fields(0)
                    facfse.ident.FormuleSTSfacture = STS_Resultats(i)
                    facfse.ident.DescFormuleSTSfacture = STS_RecupFormule(0, tmp)
                    If facfse.ident.DescFormuleSTSfacture.Type = 3760 Then
                        gr.SupprimerChamps()
                        gr.TypeDeGroupe = 3725
                        gr.AjouterChamp(facfse.ident.DescFormuleSTSfacture.Fields(2))
                        facfse.ident.LibFormuleSTSfacture = SSVBuffer2Bloc(gr.Buffer)
                    End If

            End Select
        Next i

        'Traitement des choix formule
        For i = 1 To STS_NbResultats
            If STS_Resultats(i).Type = 3760 Then
                STS_SauverChoixFormuleDansFacture(STS_Resultats(i))
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Field 0 is the prestation number (empty means the invoice level) and field 1 is the formula
    ''' number. A choice already recorded for the same act and formula is not added again, so
    ''' repeated calls do not create duplicates.
    ''' </summary>
    Public Sub STS_SauverChoixFormuleDansFacture(ByRef grp As SSVBloc)

        Dim noFormule As String, noPres As Integer, noacte As Integer

        noFormule = grp.Fields(1)
        ' An empty field gives 0 explicitly. Val would also give 0 here, and 0 selects the
        ' invoice-level list below.
        If grp.Fields(0) = "" Then noPres = 0 Else noPres = Val(grp.Fields(0))

        If Not STS_RechercherChoixFormuleDansFacture(noPres, noFormule) Then
            If noPres = 0 Then
                'C'est un choix formule au niveau Facture
                facfse.ident.nbChoixFormuleSTSfacture = facfse.ident.nbChoixFormuleSTSfacture + 1
                ReDim Preserve facfse.ident.ChoixFormuleSTSfacture(facfse.ident.nbChoixFormuleSTSfacture)
                facfse.ident.ChoixFormuleSTSfacture(facfse.ident.nbChoixFormuleSTSfacture) = grp
            Else
                'C'est un choix formule au niveau Acte
                noacte = saisiefse(corr_prest(1, noPres)).prestfac(corr_prest(2, noPres))
                facfse.prest(noacte).nbChoixFormuleSTSacte = facfse.prest(noacte).nbChoixFormuleSTSacte + 1
                ReDim Preserve facfse.prest(noacte).ChoixFormuleSTSacte(facfse.prest(noacte).nbChoixFormuleSTSacte)
                facfse.prest(noacte).ChoixFormuleSTSacte(facfse.prest(noacte).nbChoixFormuleSTSacte) = grp
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks only at 3760 entries. Returns True on the first one whose field 1 equals noformule, in
    ''' the invoice list when nopresta is 0, otherwise in the list of the act reached through
    ''' corr_prest.
    ''' </summary>
    Public Function STS_RechercherChoixFormuleDansFacture(ByRef nopresta As Integer, ByRef noformule As String) As Boolean

        Dim i As Integer, noacte As Integer, i1 As Integer, i2 As Integer, ok As Boolean

        If nopresta = 0 Then
            'C'est un choix formule au niveau Facture
            For i = 1 To facfse.ident.nbChoixFormuleSTSfacture
                If facfse.ident.ChoixFormuleSTSfacture(i).Type = 3760 Then
                    ok = (facfse.ident.ChoixFormuleSTSfacture(i).Fields(1) = noformule)
                    If ok Then Return True
                End If
            Next i
        Else
            'C'est un choix formule au niveau Acte
            noacte = saisiefse(corr_prest(1, nopresta)).prestfac(corr_prest(2, nopresta))
            For i = 1 To facfse.prest(noacte).nbChoixFormuleSTSacte
                If facfse.prest(noacte).ChoixFormuleSTSacte(i).Type = 3760 Then
                    ok = (facfse.prest(noacte).ChoixFormuleSTSacte(i).Fields(1) = noformule)
                    If ok Then Return True
                End If
            Next i
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns the last matching 3760 result, since later matches overwrite earlier ones. When
    ''' nothing matches, the returned bloc has Type 0, and callers test Type = 3760 to tell the two
    ''' cases apart.
    ''' </summary>
    Public Function STS_RecupFormule(ByRef nopresta As Integer, ByRef noformule As String) As SSVBloc

        Dim ssvVide As SSVBloc, i As Integer

        ssvVide.Type = 0
        For i = 1 To STS_NbResultats
            Select Case STS_Resultats(i).Type
                Case 3760
                    ' An empty field 0 matches nopresta 0 through both tests, because Val("") is
                    ' 0. Any other value must equal nopresta numerically, so "05" matches 5.
                    If ((STS_Resultats(i).Fields(0) = "" And nopresta = 0) Or Val(STS_Resultats(i).Fields(0)) = nopresta) _
                      Then
                        If STS_Resultats(i).Fields(1) = noformule Then ssvVide = STS_Resultats(i)
                    End If
            End Select
        Next i
        Return ssvVide

    End Function

    ''' <summary>
    ''' Creates a cancelling DRE from a transmitted one. It asks for the DRE number, checks the
    ''' practitioner and the PS-AMC conventions, duplicates the stored invoice in degraded or
    ''' secured mode, resets the copy's status, sets its lot type, and signs it. The Do loop asks
    ''' again after most input errors and ends once a DRE is generated or the user cancels.
    ''' </summary>
    Public Sub DRE_RectifAnnul()


        Dim bl As Boolean, i As Integer
        Dim GR As New GroupeSV
        Dim bl2 As Boolean, desynchro As Boolean, indOC As Short
        Dim rs4 As DAO.Recordset, num_orig As Integer, res As SSVBloc, rscte As DAO.Recordset, nopsmut As String, numutsec As Integer, rs5 As DAO.Recordset, rs6 As DAO.Recordset
        Dim rssd1 As DAO.Recordset = bdd.OpenRecordset("select * from praticien where idps =" & identtableprat, DAO.RecordsetTypeEnum.dbOpenDynaset)



        nopsmut = ""

        ' Default button 2 makes "No" the preselected answer, so pressing Enter does not erase the
        ' invoice being entered.
        bl = MsgBox("ATTENTION : l'accès à cette fonction va effacer la facture en cours de saisie..." & vbCrLf & "Etes-vous sûr de vouloir continuer ?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.Yes

        If bl Then

            initnoufds()
            bl2 = False
            Do
                'Demander quelle DRE on veut ANNULER
                Dim Rep As String
                Rep = InputBox("Indiquez le numéro de DRE que vous souhaitez Annuler :", "TransCAM")
                ' An empty answer (cancel) leaves the loop. A non-numeric or zero answer shows an
                ' error and also leaves it.
                If Rep = "" Then Exit Do
                If Val(Rep) = 0 Then
                    MsgBox("ERREUR : Le numéro de DRE indiqué est incorrect...", MsgBoxStyle.Exclamation, "TransCAM")
                    Exit Do
                Else
                    'Rechercher la DRE concernée.
                    FermerRecordset(rs4)
                    rs4 = bdd.OpenRecordset("select * from stockage_des where sdes_code = " & Val(Rep), DAO.RecordsetTypeEnum.dbOpenDynaset)
                    If rs4.EOF Then
                        MsgBox("ERREUR : La DRE numéro " & Val(Rep) & " n'a pas été trouvée.", MsgBoxStyle.Exclamation, "TransCAM")
                    Else

                        'on verifie si la dre en cours a servi a creer un blanc, si oui on recupere le numero du lot de la creation de blanc
                        If NullDonneZero(rs4.Fields("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                            num_orig = NullDonneZero(rs4.Fields("SDES_NO_FSE_ASSOCIEE"))
                        Else
                            num_orig = Rep
                        End If
                        desynchro = False
                        'on recupere le nom du medecin aui a réalise la premiere dre
                        If rs4.Fields("sdes_ident_ps").Value <> rssd1.Fields("noidentfac").Value Then
                            If MsgBox("ATTENTION : Cette DRE a été créée par le praticien " & rs4.Fields("sdes_ident_ps").Value & " (" & rs4.Fields("sdes_nom_prat").Value & ")" & vbCrLf & vbCrLf & "Voulez-vous créer la DRE d'annulation en mode désynchronisé ?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.No Then
                                Exit Do
                            Else
                                desynchro = True
                            End If
                        End If

                        If rs4.Fields("sdes_type_facture").Value <> 2 Then
                            MsgBox("ERREUR : La facture numéro " & Val(Rep) & " n'est pas une DRE.", MsgBoxStyle.Exclamation, "TransCAM")

                        ElseIf (rs4.Fields("sdes_transmise").Value = False) And (GetPrivateProfileint("FORCAGE_DEBUG", "DRE_RA_NE", 0, tcecini) = 0) Then
                            'en environnement de tests uniquement possibilite de creer une DRE d'anul
                            'pour une DRE non envoyee.
                            MsgBox("ERREUR : La DRE numéro " & Val(Rep) & " n'a pas été transmise.", MsgBoxStyle.Exclamation, "TransCAM")

                        Else
                            'Demander s'il s'agit d'une DRE sécurisée ou dégradée
                            Dim rp1 As String
                            rp1 = UCase(InputBox("Voulez-vous générer cette DRE en dégradée (D) ou en sécurisée avec la carte patient (S) ?", "TransCAM"))
                            ' Only "D" or "S" proceed. An empty answer leaves the loop, and
                            ' anything else shows an error and asks for a DRE number again.
                            Select Case rp1
                                Case "D", "S"

                                    'Creer une nouvelle facture ayant les entetes de la dre originelle
                                    FermerRecordset(rs5)
                                    ' Each unsigned stored group of the original DRE is checked. A
                                    ' 1321 group must lead to a PS-AMC convention that exists and
                                    ' allows cancellation, otherwise the loop ends with nothing
                                    ' created.
                                    rs5 = bdd.OpenRecordset("select * from stockage_fse where SFSE_SIGNEE = FALSe and SFSE_CODE_STOCK = " & Val(Rep), DAO.RecordsetTypeEnum.dbOpenDynaset)
                                    bl = False
                                    While Not rs5.EOF
                                        GR.Buffer = CStr(rs5.Fields("SFSE_SSVBLOC").Value)

                                        If GR.TypeDeGroupe = 1321 Then
                                            ' A value starting with "00" is looked up without
                                            ' those two characters, so "00ABC" is searched as
                                            ' "ABC".
                                            If Left(GR(1), 2) = "00" Then
                                                If Not recherche_OC_separee(Right(GR(1), Len(GR(1)) - 2), "", "", "", "", "", "", nopsmut, numutsec, indOC) Then
                                                    MsgBox("ERREUR : La convention PS-AMC n'a pas été trouvée, génération d'une DRE d'annulation impossible.", MsgBoxStyle.Exclamation, "TransCAM")
                                                    Exit Do
                                                End If
                                            Else

                                                If Not recherche_OC_separee(GR(1), "", "", "", "", "", "", nopsmut, numutsec, indOC) Then
                                                    MsgBox("ERREUR : La convention PS-AMC n'a pas été trouvée, génération d'une DRE d'annulation impossible.", MsgBoxStyle.Exclamation, "TransCAM")
                                                    Exit Do
                                                End If
                                            End If

                                            ' recherche_OC_separee can succeed and still leave
                                            ' numutsec at 0, which is treated as "convention not
                                            ' found" as well.
                                            If (numutsec = 0) Then
                                                MsgBox("ERREUR : La convention PS-AMC n'a pas été trouvée, génération d'une DRE d'annulation impossible.", MsgBoxStyle.Exclamation, "TransCAM")
                                                Exit Do
                                            End If

                                            FermerRecordset(rscte)
                                            rscte = bdd.OpenRecordset("select * from mutuelles4 where numero = " & numutsec & "", DAO.RecordsetTypeEnum.dbOpenDynaset)
                                            ' A DREannul value of "N", in any case, blocks the
                                            ' cancellation for this convention.
                                            If UCase(rscte.Fields("DREannul").Value) = "N" Then
                                                MsgBox("ERREUR : La convention PS-AMC de l'organisme complémentaire '" & GR(1) & "'" & vbCrLf & " n'autorise pas la création d'une DRE d'annulation.", MsgBoxStyle.Exclamation, "TransCAM")
                                                Exit Do

                                            End If

                                        End If

                                        rs5.MoveNext()
                                    End While

                                    If rp1 = "D" Then
                                        ' The duplicate's number is returned, and 0 means nothing
                                        ' was created. The degraded copy is made by
                                        ' DupliquerStockageversdegrade, the secured one by
                                        ' DupliquerStockage.
                                        i = DupliquerStockageversdegrade(bdd, "stockage", Val(Rep), True, False)
                                    Else
                                        i = DupliquerStockage(bdd, "stockage", Val(Rep), True, False)
                                    End If
                                    num_orig = i
                                    If i = 0 Then
                                        'L'utilisateur n'a rien fait
                                        Exit Do

                                    ElseIf MsgBox("Confirmez-vous la création d'une DRE d'annulation de la DRE numéro " & Rep & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "TransCAM") = MsgBoxResult.No Then
                                        ' When the user declines at the last confirmation, the
                                        ' copy already created is deleted so no orphan invoice is
                                        ' left.
                                        SupprimerStockage(bdd, "stockage", num_orig)
                                        Exit Do

                                    Else

                                        'On prend la main sur la DRE d'annulation
                                        FermerRecordset(rs4)
                                        rs4 = bdd.OpenRecordset("select * from stockage_des where sdes_code = " & num_orig, DAO.RecordsetTypeEnum.dbOpenDynaset)
                                        ' Every transmission, lot and acknowledgement field of the
                                        ' copy is reset so it looks like a new, unsent invoice
                                        ' that can be put in a lot again.
                                        rs4.Edit()
                                        'on la remet dans un etat correct afin que la sig central puisse la monter
                                        rs4.Fields("sdes_fse_signee").Value = False
                                        rs4.Fields("sdes_regroup_lot").Value = ""
                                        rs4.Fields("sdes_no_lot").Value = 0
                                        rs4.Fields("sdes_trans_en_cours").Value = False
                                        rs4.Fields("sdes_trans_demandee").Value = False
                                        rs4.Fields("sdes_date_demande").Value = DBNull.Value
                                        rs4.Fields("sdes_transmise").Value = False
                                        rs4.Fields("sdes_date_trans").Value = DBNull.Value
                                        rs4.Fields("sdes_arl").Value = False
                                        rs4.Fields("sdes_date_arl").Value = DBNull.Value
                                        rs4.Fields("sdes_acceptee").Value = False
                                        rs4.Fields("sdes_transmise").Value = False
                                        rs4.Fields("sdes_annulee").Value = False
                                        rs4.Fields("sdes_ancien_no_lot").Value = DBNull.Value
                                        rs4.Fields("sdes_no_dre_associee").Value = 0
                                        rs4.Fields("sdes_no_facture_associee").Value = 0
                                        If desynchro Then rs4.Fields("SDES_TYPE_FSE").Value = "D"

                                        rs4.Update()


                                        'On met a jour la SFSE_SSVBLOC pour faire passer le type lot à 2
                                        FermerRecordset(rs4)
                                        rs4 = bdd.OpenRecordset("select * from stockage_fse where SFSE_CODE_STOCK = " & num_orig, DAO.RecordsetTypeEnum.dbOpenDynaset)
                                        Do While Not rs4.EOF
                                            GR.Buffer = CStr(rs4.Fields("SFSE_SSVBLOC").Value)

                                            ' In each 1321 group, field 3 is blanked to 16 spaces
                                            ' and field 4 keeps its first three characters with
                                            ' "2" as the fourth, so "ABC1" becomes "ABC2".
                                            If GR.TypeDeGroupe = 1321 Then
                                                GR(3) = New String(" "c, 16)
                                                GR(4) = Left(GR(4), 3) & "2"
                                                rs4.Edit()
                                                ' The rebuilt buffer is trimmed before it is written
                                                ' back to SFSE_SSVBLOC.
                                                rs4.Fields("SFSE_SSVBLOC").Value = Trim(GR.Buffer)
                                                rs4.Update()
                                            End If
                                            rs4.MoveNext()
                                        Loop

                                        'FENETRE SABLIER 
                                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                                        ' DoEvents lets the wait cursor show before the signing
                                        ' call.
                                        Application.DoEvents()
                                        'Signer la facture
                                        i = SignerFSEStockee(bdd, "stockage", num_orig)

                                        'FENETRE SABLIER 
                                        System.Windows.Forms.Cursor.Current = Cursors.Default


                                        ' Signing returns 0 on failure. The DRE still exists in
                                        ' that case, so the user is told it was generated but not
                                        ' signed.
                                        If i = 0 Then
                                            MsgBox("La DRE d'annulation numéro " & num_orig & " a été générée, mais elle n'a pas pu être signée.", MsgBoxStyle.Information, "TransCAM")
                                        Else
                                            MsgBox("La DRE d'annulation numéro " & num_orig & " a été générée.", MsgBoxStyle.Information, "TransCAM")
                                        End If
                                        ' Setting bl2 ends the loop after one generated DRE.
                                        bl2 = True
                                    End If

                                Case ""
                                    Exit Do
                                Case Else
                                    MsgBox("ERREUR : Vous devez saisir D pour dégradée ou S pour sécurisée.", MsgBoxStyle.Exclamation, "TransCAM")
                            End Select

                        End If
                    End If
                End If
                'Revérifier si on a généré une DRE par cet écran
            Loop Until bl2

        End If
        ' All recordsets are closed on every exit path, including Exit Do. FermerRecordset ignores
        ' those never opened.
        FermerRecordset(rs4)
        FermerRecordset(rs5)
        FermerRecordset(rscte)
        FermerRecordset(rssd1)

    End Sub

    ''' <summary>
    ''' Closes the recordset when one is open and clears the caller's variable, which is passed
    ''' ByRef, so the same variable can be reopened or closed again.
    ''' </summary>
    Private Sub FermerRecordset(ByRef r As DAO.Recordset)
        If r IsNot Nothing Then r.Close()
        r = Nothing
    End Sub

    ''' <summary>
    ''' Returns the index of the first entry of type nogroupe. When nopresta is nonzero, field
    ''' nochamp must also equal nopresta through Val. Returns 0 when nothing matches, which cannot
    ''' be confused with a real entry because the arrays start at 1.
    ''' </summary>
    Public Function STS_RechercherPosition(ByRef tableau() As SSVBloc, ByRef nbtableau As Integer, ByRef nogroupe As Short, ByRef nopresta As Integer, ByRef nochamp As Short) As Integer

        Dim i As Integer

        For i = 1 To nbtableau
            If tableau(i).Type = nogroupe Then
                ' With nopresta = 0, the first group of the type is returned whatever its
                ' prestation field holds.
                If nopresta = 0 Then Return i Else If Val(tableau(i).Fields(nochamp)) = nopresta Then Return i
            End If
        Next i
        Return 0

    End Function

    ''' <summary>
    ''' Searches 3760 formula entries. When nopresta is 0, any entry with the right formula number
    ''' matches, whatever its prestation field. Returns 0 when nothing is found.
    ''' </summary>
    Public Function STS_RechercherPositionFormule(ByRef tableau() As SSVBloc, ByRef nbtableau As Integer, ByRef nopresta As Integer, ByRef nochamp As Short, ByRef noformule As String, ByRef nochampformule As Short) As Integer

        Dim i As Integer

        For i = 1 To nbtableau
            If tableau(i).Type = 3760 Then
                'Formule
                If nopresta = 0 And tableau(i).Fields(nochampformule) = noformule Then Return i
                If Val(tableau(i).Fields(nochamp)) = nopresta And tableau(i).Fields(nochampformule) = noformule Then Return i
            End If
        Next i
        Return 0
    End Function

    ''' <summary>
    ''' Builds a 3790 group whose first field is the field count of the given bloc, followed by one
    ''' "ON" per field. Str adds a leading space, so a three-field bloc gives " 3", "ON", "ON",
    ''' "ON".
    ''' </summary>
    Public Function STS_Generer3790(ByRef bloc As SSVBloc) As SSVBloc

        Dim gr As New GroupeSV, i As Integer

        gr.TypeDeGroupe = 3790
        gr.AjouterChamp(Str(bloc.FieldsCount))
        For i = 1 To bloc.FieldsCount
            gr.AjouterChamp("ON")
        Next i
        Return SSVBuffer2Bloc(gr.Buffer)

    End Function
    ''' <summary>
    ''' Writes the invoice and act formula results, selected entry groups (marked "E") and every
    ''' nonzero result (marked "S") into stockage_STS for the given invoice.
    ''' </summary>
    Public Sub STS_ArchiverGroupes(ByRef idfacture As Integer)

        Dim gr As New GroupeSV, i As Integer, j As Integer, k As Integer, rs As DAO.Recordset

        'Ne le faire que si l'option est activée
        On Error Resume Next
        ' The stockergroupes ini key defaults to 1, so archiving happens unless it is explicitly
        ' set to 0.
        If GetPrivateProfileint("STS", "stockergroupes", 1, tcecini) Then
            ' The query on SSTS_CODE = 0 opens a recordset used only to add rows.
            rs = bdd.OpenRecordset("select * from stockage_STS where SSTS_CODE = 0", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' A nonzero Type means a formula result was stored on the invoice. An empty bloc has
            ' Type 0 and is skipped.
            If Facfse.ident.FormuleSTSfacture.Type Then
                rs.AddNew()
                rs.Fields("SSTS_CODE_STOCK").Value = idfacture
                rs.Fields("SSTS_TYPE").Value = "E"
                rs.Fields("SSTS_SSVBLOC").Value = SSVBloc2Buffer(Facfse.ident.FormuleSTSfacture)
                rs.Update()
            End If
            For i = 0 To 200
                ' Input lines stop at the first empty PrestaSaisie, and each line's acts stop at
                ' the first zero PrestFac.
                If Saisiefse(i).PrestaSaisie = "" Then Exit For
                For j = 0 To 200
                    If Saisiefse(i).PrestFac(j) = 0 Then Exit For
                    If Facfse.prest(Saisiefse(i).PrestFac(j)).FormuleSTSacte.Type Then
                        rs.AddNew()
                        rs.Fields("SSTS_CODE_STOCK").Value = idfacture
                        rs.Fields("SSTS_TYPE").Value = "E"
                        rs.Fields("SSTS_SSVBLOC").Value = SSVBloc2Buffer(Facfse.prest(Saisiefse(i).PrestFac(j)).FormuleSTSacte)
                        rs.Update()
                    End If
                Next j
            Next i
            For i = 1 To STS_NbEntrees
                Select Case STS_Entrees(i).Type
                    ' Only entries of these group types are archived among all the entries kept by
                    ' STS_ConserverEntree.
                    Case 60, 3500, 3700, 3730, 3770
                        If STS_Entrees(i).Type Then
                            rs.AddNew()
                            rs.Fields("SSTS_CODE_STOCK").Value = idfacture
                            rs.Fields("SSTS_TYPE").Value = "E"
                            rs.Fields("SSTS_SSVBLOC").Value = SSVBloc2Buffer(STS_Entrees(i))
                            rs.Update()
                        End If
                End Select
            Next i
            For i = 1 To STS_NbResultats
                If STS_Resultats(i).Type Then
                    rs.AddNew()
                    rs.Fields("SSTS_CODE_STOCK").Value = idfacture
                    rs.Fields("SSTS_TYPE").Value = "S"
                    rs.Fields("SSTS_SSVBLOC").Value = SSVBloc2Buffer(STS_Resultats(i))
                    rs.Update()
                End If
            Next i
            rs.Close()
        End If

    End Sub

    ''' <summary>
    ''' Clears the AMC forcing list of each act mapped from prestation numbers 1 to 201 through
    ''' corr_prest. Acts whose rembcompforce is True keep their list.
    ''' </summary>
    Public Sub EffacerTousForcagesAMC()
        Dim i As Integer
        Dim noacte As Integer
        Dim noacte2 As Integer

        If b_test629_fonc_rev25 Then Exit Sub

        'Ré-autoriser le forfait dentaire pour tous les actes compatibles
        For noacte = 1 To 201
            noacte2 = corr_prest(1, noacte)
            i = corr_prest(2, noacte)

            ' pour le forfait dentaire 
            If (Facfse.prest(saisiefse(noacte2).prestfac(i)).rembcompforce = True) Then
            Else
                Facfse.prest(saisiefse(noacte2).prestfac(i)).nbforcageAMC = 0
                ' ReDim to 0 leaves only the unused slot, matching a count of 0.
                ReDim Facfse.prest(saisiefse(noacte2).prestfac(i)).forcageAMC(0)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a forcing value to the act at index nopresta in Facfse.prest, used directly without
    ''' going through corr_prest. A value already in the list is not added twice, and the list stays
    ''' 1-based with nbforcageAMC as its last index.
    ''' </summary>
    Public Sub AjouterForcageAMC(ByRef nopresta As Short, ByRef ValeurForcage As String)

        'Ajouter une valeur de forçage pour la prestation spécifiée
        Dim bl As Boolean
        Dim noacte As Integer
        Dim i As Integer

        noacte = nopresta
        bl = False
        For i = 1 To Facfse.prest(noacte).nbforcageAMC
            If Facfse.prest(noacte).forcageAMC(i) = ValeurForcage Then bl = True
        Next i
        If bl = False Then
            Facfse.prest(noacte).nbforcageAMC = Facfse.prest(noacte).nbforcageAMC + 1
            ReDim Preserve Facfse.prest(noacte).forcageAMC(Facfse.prest(noacte).nbforcageAMC)
            Facfse.prest(noacte).forcageAMC(Facfse.prest(noacte).nbforcageAMC) = ValeurForcage
        End If

    End Sub

End Module
