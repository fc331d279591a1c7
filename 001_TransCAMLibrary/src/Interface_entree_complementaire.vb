' Serves as the entry layer for the complementary (AMC) part of an invoice. It forwards validation
' and lookup calls to other modules, starts STS tarification, records manual AMC overrides and
' edits STS result groups. It also recomputes the night, holiday or emergency supplement on an act
' line and inserts, updates or deletes rows of the mutuelles4 table through DAO. The methods pass
' little to one another; they share module-level state instead: the invoice facfse, the entry
' lines saisiefse, the STS input and result arrays with their counts, the database handle bdd and
' the current practitioner situation situcps(situec). Each override path sets the rembcompforce
' flag on facfse.prest and also calls AjouterForcageAMC.
Imports System.Windows.Forms

Public Module Interface_entree_complementaire

    ''' <summary>
    ''' Quand le user intervient après la lecture d'une carte pour valider ou modifier les paramètres trouvés sur la carte vitale.
    ''' </summary>
    Public Function valider_parametres_complementaires_manuels(ByVal gestionUnique As Boolean, ByVal en_CMU As Boolean, ByVal en_AME As Boolean, ByVal acteEnSerie As Boolean, ByVal dreSsFse As Boolean, ByVal parametresComplementaire As parametresComplementaireStructure) As retour_valider_parametres_complementaires_manuels_str
        ' Pure pass-through: the five flags and the parameter structure go unchanged to
        ' moduleValidationParametres, and its result is returned as is.
        Return moduleValidationParametres.valider_parametres_complementaires_manuels(gestionUnique, en_CMU, en_AME, acteEnSerie, dreSsFse, parametresComplementaire)
    End Function



    ' Invoque S.T.S. dans le cas de l'assistance à la pose de la part complémentaire
    Public Function definitionPartComplementaireSTS() As Boolean
        ' The result is False only when STS is not in use, the invoice is under AMC third-party
        ' payment, at least one act is entered and a beneficiary is selected. Every other path
        ' returns True, either after STS has run or after a warning has been shown.
        Dim wok As Boolean

        If utilisationSTS = True Then
            Dim wassistance As Boolean

            wassistance = True
            ' Assisted tarification is requested with the last recorded call motive and 0 as the
            ' prestation number, where the recalculation methods below pass STS_DernierNoPresta
            ' instead.
            Call STS_Tarification(wassistance, STS_DernierMotifAppel, 0, True)

            wok = True
        Else
            ' Only the code "O" counts as AMC third-party payment; any other value ends here with
            ' a warning and no tarification.
            If facfse.ident.tpcomp <> "O" Then
                MsgBox("La facture est hors tiers payant AMC : aucune tarification complémentaire n'est effectuée.", MsgBoxStyle.Exclamation)
                wok = True
            Else
                ' nombrefse is read right after this, so this call must refresh it before the
                ' check.
                Call calcul_nombre_fse(False)
                If nombrefse = 0 Then
                    MsgBox("Vous devez saisir au moins un acte avant d'appeler l'assistance à la tarification de la part complémentaire.", MsgBoxStyle.Exclamation)
                    wok = True
                Else
                    If benec = 0 Then
                        MsgBox("Vous devez lire une carte Vitale ou choisir un patient avant d'appeler l'assistance à la tarification de la part complémentaire.", MsgBoxStyle.Exclamation)
                        wok = True
                    Else
                        wok = False
                    End If
                End If
            End If
        End If

        Return wok
    End Function

    ''' <summary>
    ''' The pair (entry line, position on the line) is mapped to an invoice prestation index through
    ''' saisiefse(ligne).prestfac. For example, if saisiefse(3).prestfac(2) is 7, prestation 7
    ''' receives the amount, is flagged as forced and is registered with forcing code "1".
    ''' </summary>
    Public Sub ajouteForcageAMC(ByVal ligne As Short, ByVal index_acte_sur_ligne As Short, ByVal valeur As Double)
        facfse.prest(saisiefse(ligne).prestfac(index_acte_sur_ligne)).rembcomp = valeur
        facfse.prest(saisiefse(ligne).prestfac(index_acte_sur_ligne)).rembcompforce = True
        AjouterForcageAMC(saisiefse(ligne).prestfac(index_acte_sur_ligne), "1")
    End Sub

    Public Sub recalculerComplementaire(ByVal forcerAssistance As Boolean)

        ' EffacerTousForcagesAMC runs both before and after the current results are saved into the
        ' invoice, so the save step and the tarification below each start right after a clearing.
        EffacerTousForcagesAMC()
        STS_SauvegarderResultatsDansFacture()
        EffacerTousForcagesAMC()

        ' Left at its default of 0 when the practitioner row is missing, which selects the
        ' unassisted call below.
        Dim assistance As Short

        If forcerAssistance Then
            assistance = 1
        Else
            rs = bdd.OpenRecordset("select * from praticien where idps =" & identtableprat)
            If rs.EOF = False Then
                assistance = zerosinull(rs.Fields("STSassistanceAuto"))
            End If
        End If

        ' Only the value 1 requests assistance; any other stored value, such as 2, falls through
        ' to the unassisted call.
        If assistance = 1 Then
            STS_Tarification(True, STS_DernierMotifAppel, STS_DernierNoPresta, False)
        Else
            ' Le module du praticien est configuré avec "STSassistanceAuto "=0 --> on ne demande pas d'assistance
            STS_Tarification(False, STS_DernierMotifAppel, STS_DernierNoPresta, False)
        End If
    End Sub

    ''' <summary>
    ''' Stores a user edit of one STS result cell. When the edit concerns the AMC amount or a CRE
    ''' entry, it also marks the affected prestations as forced. nochamp is 1-based while Fields is
    ''' 0-based, so nochamp 15 writes Fields(14).
    ''' </summary>
    Public Sub enregistrement_modifsSTS(ByVal indexresultat As Integer, ByVal nochamp As Integer, ByVal valeur As String)
        Dim nocontrat As Integer
        Dim cre As Integer

        STS_Resultats(indexresultat).Fields(nochamp - 1) = valeur
        ' In a 1610 group, column 15 is the edited amount and Fields(0) holds the prestation
        ' number. That prestation is registered as forced and flagged on the invoice, and
        ' b_test629_fonc_rev25 is set.
        If STS_Resultats(indexresultat).Type = 1610 And nochamp = 15 Then
            b_test629_fonc_rev25 = True
            AjouterForcageAMC(Val(STS_Resultats(indexresultat).Fields(0)), "1")
            facfse.prest(Val(STS_Resultats(indexresultat).Fields(0))).rembcompforce = True
        End If

        ' traitement de la mutuelle en CRE si l'utlisateur saisit un montant dans la colonne décomptage
        If facfse.ident.cc.referencejustif <> "" Then
            If STS_Resultats(indexresultat).Type = 1910 And nochamp = 6 Then
                ' valeur is converted implicitly to Integer here, so a decimal amount is rounded
                ' before it is shared out.
                cre = valeur
                ' Results are indexed from 1 to STS_NbResultats. The entered amount is shared out
                ' in result order: each 1610 contract with both Fields(5) and Fields(13) filled
                ' can take up to Fields(5) minus Fields(13), which goes into Fields(14), and the
                ' remainder moves on. Example: with cre at 30, a first contract of 50 and 30 takes
                ' 20, leaving 10. A second contract of 40 and 25 could take 15, so it gets the
                ' remaining 10 and cre drops to 0.
                For nocontrat = 1 To STS_NbResultats
                    ' recensement de la cre saisie et des mutuelles traitant la cre (CAI renseigné)
                    If STS_Resultats(nocontrat).Type = 1610 Then
                        If STS_Resultats(nocontrat).Fields(5) <> "" And STS_Resultats(nocontrat).Fields(13) <> "" Then
                            If cre >= STS_Resultats(nocontrat).Fields(5) - STS_Resultats(nocontrat).Fields(13) Then
                                STS_Resultats(nocontrat).Fields(14) = STS_Resultats(nocontrat).Fields(5) - STS_Resultats(nocontrat).Fields(13)
                                cre = cre - (STS_Resultats(nocontrat).Fields(5) - STS_Resultats(nocontrat).Fields(13))
                                AjouterForcageAMC(Val(STS_Resultats(nocontrat).Fields(0)), "1")
                                facfse.prest(Val(STS_Resultats(nocontrat).Fields(0))).rembcompforce = True
                            Else
                                ' Once cre falls short of a contract's share, that contract gets
                                ' what is left and cre becomes 0. Later qualifying contracts then
                                ' receive 0 unless their share is zero or negative, and each one
                                ' is still registered as forced.
                                STS_Resultats(nocontrat).Fields(14) = cre
                                AjouterForcageAMC(Val(STS_Resultats(nocontrat).Fields(0)), "1")
                                facfse.prest(Val(STS_Resultats(nocontrat).Fields(0))).rembcompforce = True
                                cre = 0
                            End If
                        End If
                    End If
                Next
                ' forcage AMC ligne de saisie (cas cre= 0) mise à jour
                AjouterForcageAMC(Val(STS_Resultats(indexresultat).Fields(0)), "1")
                facfse.prest(Val(STS_Resultats(indexresultat).Fields(0))).rembcompforce = True
            End If
        End If

    End Sub

    'Fonction stockant et allouant à une formule de groupe un indice dans l'indexage stockage_formules.
    Public Function StockerOuRemplacerFormule(ByVal nopresta As Integer, ByVal noformule As String) As Integer
        ' Delegates to the STS module of the same name and returns its index unchanged.
        Return STS.StockerOuRemplacerFormule(nopresta, noformule)
    End Function

    Public Sub InsererStructuresManquantesEntree(ByVal nbActes As Integer)
        Call STS.InsererStructuresManquantesEntree(nbActes)
    End Sub

    ''' <summary>
    ''' Shows each STS input group in turn in a debug dialog, reusing one GroupeSV whose buffer is
    ''' replaced for each group. Answering Cancel stops the walk, so the later groups are not shown.
    ''' </summary>
    Public Sub afficherGroupesSTSEnEntree()
        Dim groupeCourant As GroupeSV
        Dim numGoupe As Integer

        groupeCourant = New GroupeSV
        For numGoupe = 1 To STS_NbEntrees
            groupeCourant.Buffer = SSVBloc2Buffer(STS_Entrees(numGoupe))
            If groupeCourant.AfficherPourDebug("STS - En entrée", 65, "", 0) = MsgBoxResult.Cancel Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same walk as the input display, over the result groups 1 to STS_NbResultats.
    ''' </summary>
    Public Sub afficherGroupesSTSEnSortie()
        Dim groupeCourant As GroupeSV
        Dim numGoupe As Integer

        groupeCourant = New GroupeSV
        For numGoupe = 1 To STS_NbResultats
            groupeCourant.Buffer = SSVBloc2Buffer(STS_Resultats(numGoupe))
            If groupeCourant.AfficherPourDebug("STS - En sortie", 65, "", 0) = MsgBoxResult.Cancel Then
                Exit For
            End If
        Next
    End Sub

    Public Sub recalculerTarificationAuto()
        ' Unlike recalculerComplementaire(True), this reruns assisted tarification without first
        ' clearing AMC forcings or saving the previous results into the invoice.
        STS_Tarification(True, STS_DernierMotifAppel, STS_DernierNoPresta, False)
    End Sub

    ''' <summary>
    ''' The prestation's data is erased first, and the STS results are then saved into the invoice
    ''' with the same save that recalculerComplementaire uses.
    ''' </summary>
    Public Sub effacerPrestationAvantRecalcul(ByRef noPresta As Integer)
        Call EffacerAvantRecalcul(noPresta)
        Call STS_SauvegarderResultatsDansFacture()
    End Sub

    ''' <summary>
    ''' This function and okcorreg below are plain pass-throughs to the Mutuelles module.
    ''' </summary>
    Public Function voircompmutuelle140() As Boolean
        Return Mutuelles.voircompmutuelle140()
    End Function

    Public Function okcorreg(ByVal reg As String, ByVal cai As String, ByVal cen As String, ByVal regcaicenbrut As Object) As Boolean
        Return Mutuelles.okcorreg(reg, cai, cen, regcaicenbrut)
    End Function

    Public Function getNumContrat() As Integer
        ' Returns the module-level widentct as it stands; nothing in this module sets it.
        Return widentct
    End Function

    ''' <summary>
    ''' Permet de charger une table commune avec l'assurance complémentaire. Afin de sélectionner le signataire
    ''' </summary>
    ''' <param name="rscomp">RecordSet déjà ouvert sur la table des complémentaires</param>
    ''' <param name="critere">Où ne sélectionner que les adhérents correspondant à la convention sélectionnée</param>
    ''' <param name="titre">Titre de la sélection pour la remplir avec cette table.</param>
    ''' <param name="versQui">Composant graphique à remplir.</param>
    Public Function remplirListeComplementaire(ByRef rscomp As DAO.Recordset, ByVal critere As String, ByVal titre As String, ByRef versQui As ListView) As Boolean
        Dim nbLignes As Integer

        ' nbLignes stays 0 when the search returns a negative value, so a failed search and an
        ' empty result both give False.
        If recherchecomp(rscomp, critere) >= 0 Then
            nbLignes = remplirliste(colaffcomp, chcomp, titre, versQui, rscomp)
        End If
        If nbLignes > 0 Then
            remplirListeComplementaire = True
        Else
            remplirListeComplementaire = False
        End If
    End Function

    ''' <summary>
    ''' Initialise les infos sur une liste de complémentaire afin de la charger avec un critère.
    ''' </summary>
    ''' <param name="titre">Titre de la sélection</param>
    ''' <param name="versQui">Composant graphique à remplir.</param>
    Public Function initMajComplementaire(ByVal titre As String, ByRef versQui As ListView) As Boolean
        ' On success the list sort is reset to identsignataire then numcontrat, and the descending
        ' setting is cleared. On failure the sort fields are left as they were.
        If impfds.initliste(impfds.colaffcomp, impfds.chcomp, titre, versQui) >= 0 Then
            impfds.triencourscomp = "identsignataire"
            impfds.triencours2comp = "numcontrat"
            impfds.descencourscomp = ""
            initMajComplementaire = True
        Else
            initMajComplementaire = False
        End If
    End Function


    ''' <summary>
    ''' Définit la partie complémentaire globale pour chaque acte.
    ''' </summary>
    Public Function setComplementActe(ByVal index As Short, ByVal presta As String, ByVal complement As String, ByVal detpremlig As Short) As Double
        ' Replaces the supplement code on one act and adjusts its paid amount. The supplement for
        ' the previous code in wcomplementp is subtracted first; then the new code is stored and
        ' its supplement is added. N uses the night amounts, F the holiday amounts and U the
        ' emergency amount. The act sits at wprest(detpremlig + index + 1), while its entry line
        ' is saisiefse(detpremlig + index).
        Dim valeur As Double
        Dim zone As String
        Dim indfse As Integer
        Dim indd As Integer
        Dim i As Integer
        Dim mtm As Double

        ' mtm starts at the current paid amount, so when neither the old code nor the new one is
        ' N, F or U, the amount comes back unchanged.
        mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
        zone = facfse.wprest(detpremlig + index + 1).wcomplementp
        If zone <> "" Then
            If zone = "N" Then
                If presta <> "SFI" Then
                    wmajornuitferie = 0
                    i = detpremlig + index + 1
                    ' indc is handed over through the local indd and then takes whatever value
                    ' indd holds after the call. wmajornuitferie is reset to 0 just before, so the
                    ' value read afterwards comes from this calculation.
                    indd = indc
                    indfse = detpremlig + index
                    Call CalculBaseTauxRembW_140_NGAP(i, indd, indfse)
                    indc = indd
                    ' The amount removed is the larger of the computed majoration and the fixed
                    ' night supplement: with 20 computed and a fixed 35, 35 is subtracted.
                    If wmajornuitferie > complementprestationnuit Then
                        facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - wmajornuitferie
                    Else
                        facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - complementprestationnuit
                    End If
                    mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
                Else
                    ' SFI acts use a fixed night amount and skip the rate calculation.
                    facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - complementprestationnuitsfi
                    mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
                End If
            End If
            If zone = "F" Then
                If presta <> "SFI" Then
                    wmajornuitferie = 0
                    indfse = detpremlig + index + 1
                    indd = indc
                    i = detpremlig + index
                    ' Receives the same values as the night branch, passed under swapped local
                    ' names: the act row first and the entry line last.
                    Call CalculBaseTauxRembW_140_NGAP(indfse, indd, i)
                    indc = indd
                    ' For specialty "24" with an act dated before 01/01/2009 (the DateDiff from
                    ' the act date to that date is positive), the floor is 7.8 instead of
                    ' complementprestationferie. A computed 5 removes 7.8, while a computed 9
                    ' removes 9.
                    If situcps(situec).Fields(13) = "24" And DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(saisiefse(detpremlig + index).datesaisie), CDate("01/01/2009")) > 0 Then
                        If wmajornuitferie > 7.8 Then
                            facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - wmajornuitferie
                        Else
                            facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - 7.8
                        End If
                    Else
                        If wmajornuitferie > complementprestationferie Then
                            facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - wmajornuitferie
                        Else
                            facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - complementprestationferie
                        End If
                    End If
                    mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
                Else
                    facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - complementprestationferiesfi
                    mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
                End If
            End If
            If zone = "U" Then
                ' The emergency supplement is flat, with no SFI case and no rate calculation.
                facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye - complementprestationurgence
                mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
            End If
        End If
        ' The new code is stored before its supplement is added, so a later call removes the
        ' supplement of this code.
        facfse.wprest(detpremlig + index + 1).wcomplementp = complement
        ' The non-SFI night case returns right after adding. For example, a paid amount of 50 with
        ' 20 computed and a fixed night amount of 35 gives 85. Other cases fall through to the
        ' final return of mtm.
        If complement = "N" Then
            If presta <> "SFI" Then
                wmajornuitferie = 0
                indfse = detpremlig + index + 1
                indd = indc
                i = detpremlig + index
                Call CalculBaseTauxRembW_140_NGAP(indfse, indd, i)
                indc = indd
                If wmajornuitferie > complementprestationnuit Then
                    facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + wmajornuitferie
                Else
                    facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + complementprestationnuit
                End If
                valeur = facfse.wprest(detpremlig + index + 1).wmontantpaye
                Return valeur
            Else
                facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + complementprestationnuitsfi
                mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
            End If
        End If
        ' Mirrors the holiday removal branch, adding instead of subtracting, with the same 7.8
        ' floor rule for specialty "24".
        If complement = "F" Then
            If presta <> "SFI" Then
                wmajornuitferie = 0
                i = detpremlig + index + 1
                indd = indc
                indfse = detpremlig + index
                Call CalculBaseTauxRembW_140_NGAP(i, indd, indfse)
                indc = indd
                If situcps(situec).Fields(13) = "24" And DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate(saisiefse(detpremlig + index).datesaisie), CDate("01/01/2009")) > 0 Then
                    If wmajornuitferie > 7.8 Then
                        facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + wmajornuitferie
                    Else
                        facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + 7.8
                    End If
                Else
                    If wmajornuitferie > complementprestationferie Then
                        facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + wmajornuitferie
                    Else
                        facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + complementprestationferie
                    End If
                End If
                mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
            Else
                facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + complementprestationferiesfi
                mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
            End If
        End If
        If complement = "U" Then
            facfse.wprest(detpremlig + index + 1).wmontantpaye = facfse.wprest(detpremlig + index + 1).wmontantpaye + complementprestationurgence
            mtm = facfse.wprest(detpremlig + index + 1).wmontantpaye
        End If
        ' When the new code is none of N, F or U, the value returned is the amount left after the
        ' old supplement was removed.
        valeur = mtm
        Return valeur
    End Function

    ''' <summary>
    ''' Insère ou modifie un complémentaire dans la table. Selon valeur du booléen ajout on doit insèrer un nouveau complementaire ou modifier le complémentaire spécifié par numMutuelle avec les valeurs en entrée
    ''' dans infosComplementaires. is possible de modifier un complémentaire manuellement, mais avant c'était fait par un formulaire spécifique en accès important directement dans le bd32. Ce processus est très inapproprié
    ''' car il est important de mettre un verrou en écriture qui bloque les mises jours asynchrones. En cas d'oubli du verrou il y a de gros troubles à dévérouiller le tout. Plus la structure évolue, et plus les propriétés deviennent
    ''' lourdes à gérer.
    ''' du coup on étudie le faire via ce process pour mettre le verrou en écriture, via des paramèteres pour gérer ces propriétés de structure.
    ''' </summary>
    ''' <remarks>Manque à gerer les autres propriétés de la structure major pour enregistrer et lire les propriétés : numero, libellecontrat, specialite, adresseprischarg, dredec, dreso, </remarks>
    Public Sub majcomp(ByVal ajout As Boolean, ByVal numMutuelle As String, ByVal typeContrat As String, ByVal infosComplementaire As frecord)

        ' Writes the fields of infosComplementaire into mutuelles4, either as a new row or onto
        ' the row whose numero is numMutuelle, and stamps the row with the current practitioner
        ' specialty.
        Dim rsmajmutuelle As DAO.Recordset

        If ajout Then
            'Crée un nouveau complèmentaire
            sqlstr = "select * from mutuelles4 where numero=0"
            rsmajmutuelle = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            rsmajmutuelle.AddNew()
        Else
            'Met à jour un complèmentaire selon son numéro
            sqlstr = "select * from mutuelles4 where numero=" & Val(numMutuelle)
            rsmajmutuelle = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' No row exists for this number, so the user is warned and nothing is written.
            If rsmajmutuelle.EOF And rsmajmutuelle.EOF Then
                MsgBox("MAJ et pas trouvé ???")
                rsmajmutuelle.Close()
                Exit Sub
            Else
                ' A found row with no specialty (null or 0) is not edited. Instead, a new row is
                ' added with the given values and the current specialty, and the found row is left
                ' unchanged.
                If IsDBNull(rsmajmutuelle.Fields("specialite").Value) Then
                    rsmajmutuelle.AddNew()
                Else
                    If rsmajmutuelle.Fields("specialite").Value = 0 Then
                        rsmajmutuelle.AddNew()
                    Else
                        rsmajmutuelle.Edit()
                    End If
                End If

            End If
        End If

        rsmajmutuelle.Fields("numcontrat").Value = infosComplementaire.wnumcontrat
        rsmajmutuelle.Fields("identsignataire").Value = infosComplementaire.widentsignataire
        rsmajmutuelle.Fields("libellesignataire").Value = infosComplementaire.wlibellesignataire
        rsmajmutuelle.Fields("libelleorganisme").Value = infosComplementaire.wlibelleorganisme
        rsmajmutuelle.Fields("typeconvention").Value = infosComplementaire.wtypeconvention
        rsmajmutuelle.Fields("Routage").Value = infosComplementaire.wroutage
        rsmajmutuelle.Fields("domaine").Value = infosComplementaire.wdomaine
        rsmajmutuelle.Fields("hote").Value = infosComplementaire.whote
        rsmajmutuelle.Fields("criteresecondaire").Value = infosComplementaire.wcriteresecondaire
        rsmajmutuelle.Fields("oper").Value = infosComplementaire.woper
        rsmajmutuelle.Fields("aiguillageSTS").Value = infosComplementaire.waiguillageSTS
        rsmajmutuelle.Fields("dreannul").Value = infosComplementaire.wDREannul
        rsmajmutuelle.Fields("dremodif").Value = infosComplementaire.wDREmodif

        rsmajmutuelle.Fields("conventiongroupee").Value = infosComplementaire.wconventiongroupee
        ' The stored flag is the opposite of the input: a deactivation of "O" stores "N", and any
        ' other value stores "O".
        If infosComplementaire.wdesactivationsts = "O" Then
            rsmajmutuelle.Fields("activationsts").Value = "N"
        Else
            rsmajmutuelle.Fields("activationsts").Value = "O"
        End If
        rsmajmutuelle.Fields("attestationpapier").Value = infosComplementaire.wattestationpapier
        ' An empty agreement type is not written, so an update keeps the stored one and a new row
        ' leaves the field unset.
        If infosComplementaire.wtypeaccord.Length > 0 Then
            rsmajmutuelle.Fields("typeaccord").Value = infosComplementaire.wtypeaccord
        End If
        ' typeContrat is stored as a number through Val, so non-numeric text becomes 0.
        rsmajmutuelle.Fields("typecontrat").Value = Val(typeContrat)
        ' The specialty comes from the current practitioner situation, not from
        ' infosComplementaire. A later update of this row therefore edits it in place unless that
        ' specialty is 0.
        rsmajmutuelle.Fields("specialite").Value = situcps(situec).Fields(13)

        rsmajmutuelle.Update()
        rsmajmutuelle.Close()
        rsmajmutuelle = Nothing
    End Sub

    ''' <summary>
    ''' Deletes the current record of the query on numero, with Val turning non-numeric text into 0.
    ''' When several rows share the number, only the first one returned is deleted; when no row is
    ''' found, nothing changes.
    ''' </summary>
    Public Sub supprimerMutuelle(ByVal numeroMutuelle As String)
        Dim rsmajmutuelle As DAO.Recordset

        sqlstr = "select * from mutuelles4 where numero=" & Val(numeroMutuelle)
        rsmajmutuelle = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rsmajmutuelle.EOF And rsmajmutuelle.EOF Then
        Else
            rsmajmutuelle.Delete()
        End If
        rsmajmutuelle.Close()
    End Sub

    ''' <summary>
    ''' Builds a new structure with its own parametres object and copies the listed fields one by
    ''' one. When the input has no parametres, the copy still gets a new
    ''' parametresComplementaireStructure rather than Nothing. The two top-level fields are copied
    ''' in both cases.
    ''' </summary>
    Public Function dupliquerParametres(ByVal paramEntree As infosComplementaireStr) As infosComplementaireStr
        Dim paramSortie As infosComplementaireStr

        paramSortie = New infosComplementaireStr

        paramSortie.parametres = New parametresComplementaireStructure()
        If paramEntree.parametres IsNot Nothing Then
            paramSortie.parametres.dateDeReference = paramEntree.parametres.dateDeReference
            paramSortie.parametres.forcageTopM = paramEntree.parametres.forcageTopM
            paramSortie.parametres.index_beneficiaire = paramEntree.parametres.index_beneficiaire
            paramSortie.parametres.noAdherent = paramEntree.parametres.noAdherent
            paramSortie.parametres.contrat = paramEntree.parametres.contrat

            paramSortie.parametres.routage = paramEntree.parametres.routage
            paramSortie.parametres.domaine = paramEntree.parametres.domaine
            paramSortie.parametres.indicateurDeTraitement = paramEntree.parametres.indicateurDeTraitement
            paramSortie.parametres.hote = paramEntree.parametres.hote

            paramSortie.parametres.codeSTS = paramEntree.parametres.codeSTS
            paramSortie.parametres.noAssureAMC = paramEntree.parametres.noAssureAMC
            paramSortie.parametres.numeroAMC = paramEntree.parametres.numeroAMC
            paramSortie.parametres.type = paramEntree.parametres.type
            paramSortie.parametres.critSec = paramEntree.parametres.critSec
            paramSortie.parametres.debutValidite = paramEntree.parametres.debutValidite
            paramSortie.parametres.finValidite = paramEntree.parametres.finValidite
            paramSortie.parametres.tagDonneesFiches = paramEntree.parametres.tagDonneesFiches
            paramSortie.parametres.attestationPresentee = paramEntree.parametres.attestationPresentee

            paramSortie.parametres.priseEnCharge = paramEntree.parametres.priseEnCharge
            paramSortie.parametres.referencePriseEnChargeAmc = paramEntree.parametres.referencePriseEnChargeAmc

            paramSortie.parametres.reponseDevaforableAccordAMO = paramEntree.parametres.reponseDevaforableAccordAMO
            paramSortie.parametres.mutuelleAnnulee = paramEntree.parametres.mutuelleAnnulee
            paramSortie.parametres.modifAutoContrat = paramEntree.parametres.modifAutoContrat
        End If

        paramSortie.possedeDesDroitsComplementairesADateRefAMCb = paramEntree.possedeDesDroitsComplementairesADateRefAMCb
        paramSortie.typeComplementaire = paramEntree.typeComplementaire

        Return paramSortie
    End Function

End Module
