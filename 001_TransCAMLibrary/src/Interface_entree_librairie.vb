Imports Microsoft.VisualBasic.Compatibility
Imports structures_publiques_cps
Imports structures_publiques_cartevitale
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.structures_publiques_fse

Imports TransCAM_Library.mbrouillon
Imports TransCAM_Library.mdetailCCAM
Imports TransCAM_Library.mparcoursdesoins

Imports TransCAM_Library.structures_publiques_sts

''' <summary>
''' Entry points for other applications. Most calls read or change one shared current care sheet
''' (facfse, saisiefse, line indc, situation situec), so they act on whichever FSE is loaded.
''' </summary>
Public Module Interface_entree_librairie

#Region "Types publics"

    ''' <summary>
    ''' One row of annuaireCSV as returned by getListeCorrespondants; Null columns come back
    ''' through videsinull.
    ''' </summary>
    Public Structure strCorrespondants
        Public civilite As String
        Public nom As String
        Public prenom As String
        Public codePostal As String
        Public commune As String
        Public fonction As String
        Public service As String
        Public caisse As String
        Public telephone As String
        Public email As String
        Public fax As String
    End Structure

#End Region


    '
    '     Module d'entrée pour toutes les fonctions de TCEC appelables depuis d'autres applications
    '

    ''' <summary>
    ''' Permet de créer un enregistrement dans la table des FSE et des différents stockages associés. Aucune étape (création de la SSV, dépôts intermédiaires, etc) n'est effectuée dans cette fonction : il faudra le faire manuellement tout de suite après, comme dans le cas d'un enregistrement depuis la page "FSE" classique.
    ''' </summary>
    ''' <param name="dateActe0">On spécifie la valeur que l'on souhaite dans la date de l'acte. Passer une chaine vide pour avoir deux dates correspondant aux dates des premiers et derniers actes facturés.</param>
    ''' <param name="indiceSaisie">Le numéro de facture à enregistrer</param>
    ''' <param name="montantPaye">Montant réglé dans la table des règlements</param>
    ''' <param name="timer_vitale">Permet d'enregistrer les accusés reçus de type (FSE1+1)</param>
    ''' <returns>True si l'enregistrement s'est déroulé sans erreur. Tout autre cas retourne false</returns>
    ''' <remarks></remarks>
    Public Function enregistrement_fse(ByRef dateActe0 As String, indiceSaisie As Short, montantPaye As String, ByRef timer_vitale As Timer) As Boolean
        Return ssvfse.enregistrement_fse(dateActe0, indiceSaisie, montantPaye, timer_vitale)
    End Function

    ''' <summary>
    ''' Permet de nettoyer les données de la carte vitale (efface le détails des contrats complémentaires, etc)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub efface_contrat_complementaire()
        vbcartevitale.razcontratcomp()
    End Sub

    ''' <summary>
    ''' Permet de récupérer la date de naissance du bénéficiaire en cours depuis la carte vitale
    ''' </summary>
    ''' <returns>Retourne la date au format jj/mm/aaaa. Si aucune date n'a été trouvée, cette varibale retournera '01/01/01'</returns>
    ''' <remarks></remarks>
    Public Function getDateDeNaissanceATester() As Date
        ' Fallback for a card birth date that is not a valid date. When the first four
        ' characters are numeric they are read as a year; otherwise characters 7 to 10 are.
        ' The result is 1 January of that year, so '00/00/1985' gives 01/01/1985.
        If Not IsDate(cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE))) Then
            If IsNumeric(Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)) Then
                ' A leading year is kept only from 1900 up to the current year; anything else
                ' gives the sentinel date. The year taken from characters 7 to 10 has no such
                ' range check.
                If CDbl(Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)) > 1899 And CDbl(Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)) <= Year(Now) Then
                    ' Day and month are both 01, so the string parses the same whatever
                    ' day/month order the current culture uses.
                    Return CDate("01/01/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4))
                Else
                    Return CDate("01/01/01")
                End If
            Else
                If Not IsNumeric(Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 4)) Then
                    GoTo horsdate
                Else
                    Return CDate("01/01/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 4))
                End If
            End If
        Else
            Return CDate(cvdatejjmmaaaa(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)))
        End If
' Reached when neither position holds a numeric year. It returns the same sentinel as an
' out-of-range year.
horsdate:
        Return CDate("01/01/01")
    End Function

    ''' <summary>
    ''' Permet de réinitialiser les données de complementaires après fin d'enregistrement d'une fse (réinit aussi 'souffrance' de la complémentaire)
    ''' </summary>
    ''' <param name="razComplementaire"></param>
    ''' <remarks></remarks>
    Public Sub fin_enregistrement_fse(razComplementaire As Boolean)
        If razComplementaire Then
            vbcartevitale.razcontratcomp()
            benec = 0
        End If
        ' DumpAll takes precedence over DumpLast; both are read from fisisv32.ini. The dump
        ' runs before initnoufds.
        If GetPrivateProfileint("Options", "DumpAll", 0, "fisisv32.ini") <> 0 Then
            NotesTLB.DumpFacture(False, True)
        ElseIf GetPrivateProfileint("Options", "DumpLast", 0, "fisisv32.ini") <> 0 Then
            NotesTLB.DumpFacture(False, False)
        End If
        initnoufds()
    End Sub

    ''' <summary>
    ''' En cas d'accident du travail pour un prestataire dont les données viennent de la CPS, permet de changer l'identifiant de l'accident du travail.
    ''' </summary>
    ''' <param name="identActe"></param>
    ''' <param name="cleActe"></param>
    ''' <returns>True si changement possible lié à une information validée par la sécurité sociale ou la mutuelle. False sinon. Les identifiants de cet accident du travail changeront dans la fse en cours</returns>
    ''' <remarks></remarks>
    Public Function changementIdentCleAccidentDeTravail(identActe As String, cleActe As String) As Boolean
        ' The new number and key are stored before being checked, so they stay in the FSE even
        ' when False is returned.
        facfse.ident.noacc = identActe
        facfse.ident.cleacct = cleActe
        If controlecleacct(identActe & cleActe) <> 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Permet de signifier au télé-médecin qu'un forçage lié au type de facturation est retenu (amme/amo/amc)
    ''' </summary>
    ''' <param name="codeForcage">Code du forçage rattaché</param>
    ''' <remarks></remarks>
    Public Sub ajouteForcageAMO_Lib(codeForcage As String)
        ajouteforcageAMO(codeForcage)
    End Sub

    ''' <summary>
    ''' Indique si le forçage AMO spécifié est déjà déclaré dans la fse en cours
    ''' </summary>
    ''' <returns></returns>
    Public Function possedeForcage(codeForcage As String) As Boolean
        ' The forcing list is 1-based; a count of 0 returns False.
        For j As Integer = 1 To facfse.ident.nbforcageFACAMO
            If facfse.ident.forcageFACAMO(j) = codeForcage Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Permet d'envoyer en télétransmission une demande de rectification d'annulation pour une dre donnée
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub envoyerDreAnnulation()
        STS.DRE_RectifAnnul()
    End Sub


    ''' <summary>
    ''' Déclare que la cotation (indépendamment de la cotation technique bloquante portée sur chaque acte hors référentiel) de la fse en cours est hors référentiel
    ''' </summary>
    ''' <returns></returns>
    Public Function referencehorsdroitsAMO(ByRef refdate As Date, useVitale As Boolean, Optional beneficiaire As Integer = -1) As Boolean
        Return vbcartevitale.referencehorsdroitsAMO(refdate, useVitale, beneficiaire)
    End Function

    ''' <summary>
    ''' Permet de purger la base de données
    ''' </summary>
    ''' <param name="iType">Type de données à purger</param>
    ''' <param name="iDuree">Données à conserver</param>
    ''' <param name="enrDeleted">Nombre de données supprimées</param>
    ''' <param name="filesDeleted">Nombre de fichier supprimé</param>
    ''' <remarks></remarks>
    Public Sub purger(iType As PURGEAUTO_TYPE, iDuree As PURGEAUTO_DUREE, ByRef enrDeleted As Integer, ByRef filesDeleted As Integer)
        ' PURGEAUTO_MAX means every type: types 0 to 13 are purged in turn, and the same value
        ' is sent at the end as the final progress report.
        If iType = PURGEAUTO_TYPE.PURGEAUTO_MAX Then
            'iteration sur tous les types
            Purge_EnrDeleted = 0
            Purge_FilesDeleted = 0
            For c As Integer = 0 To 13
                ' Progress goes to interface_librairie first. The purgeFrm dialog is updated
                ' only when that callback returns False and the dialog is open, which is the
                ' case while AutoPurge shows it.
                If Not interface_librairie.signalerAvancementPurge(c, iDuree, Purge_EnrDeleted, Purge_FilesDeleted) And purgeFrm IsNot Nothing Then
                    purgeFrm.signalerAvancementPurge(c, iDuree, Purge_EnrDeleted, Purge_FilesDeleted)
                End If
                PurgeAuto(c, iDuree)
            Next
        Else
            'iteration sur un type précis
            Purge_EnrDeleted = 0
            Purge_FilesDeleted = 0
            If Not interface_librairie.signalerAvancementPurge(iType, iDuree, Purge_EnrDeleted, Purge_FilesDeleted) And purgeFrm IsNot Nothing Then
                purgeFrm.signalerAvancementPurge(iType, iDuree, Purge_EnrDeleted, Purge_FilesDeleted)
            End If
            PurgeAuto(iType, iDuree)
        End If
        enrDeleted = Purge_EnrDeleted
        filesDeleted = Purge_FilesDeleted

        ' Final report with PURGEAUTO_MAX and the totals, sent after either branch.
        If Not interface_librairie.signalerAvancementPurge(PURGEAUTO_TYPE.PURGEAUTO_MAX, iDuree, Purge_EnrDeleted, Purge_FilesDeleted) And purgeFrm IsNot Nothing Then
            purgeFrm.signalerAvancementPurge(PURGEAUTO_TYPE.PURGEAUTO_MAX, iDuree, Purge_EnrDeleted, Purge_FilesDeleted)
        End If

    End Sub

    ''' <summary>
    ''' Permet de purger les logs et les traces de 'xxx' jours/mois
    ''' </summary>
    ''' <param name="iDuree"></param>
    ''' <remarks></remarks>
    Public Sub PurgeLog(iDuree As PURGEAUTO_DUREE)
        AutoPurgMod.PurgeLog(iDuree)
    End Sub

    ''' <summary>
    ''' Retourne le libellé d'un régime d'assurance maladie et son centre éventuel
    ''' </summary>
    ''' <param name="regime"></param>
    ''' <param name="caisse"></param>
    ''' <param name="centre"></param>
    ''' <param name="aveccrlf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function get_libelle_regime(regime As String, caisse As String, centre As String, aveccrlf As Boolean) As String
        Return libelleregime(regime, caisse, centre, aveccrlf)
    End Function

    ''' <summary>
    ''' Renvoi des informations complémentaires à afficher
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getInfos() As List(Of String)
        Return mInfos.getInfos()
    End Function

    ''' <summary>
    ''' Retourne les informations principales du lecteur (Qualification, Firmware, date de mise à jour, Date serveur, numéro de matricule)
    ''' </summary>
    ''' <param name="VerDLL"></param>
    ''' <param name="strDateHeure"></param>
    ''' <param name="constructeur"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getInfosLecteur(VerDLL As Integer, ByRef strDateHeure As String, ByRef constructeur As String) As List(Of String)
        Return mInfos.getInfosLecteur(VerDLL, strDateHeure, constructeur)
    End Function

    ''' <summary>
    ''' Permet de déclarer que l'utilisateur affirme que les données à recevoir correspondent bien à l'assuré pour lequel l'utilisateur veut intégrer des données. Nécessaire dans le cas d'un changement d'orthographe des informations de la carte.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setDesynchro()
        vbcartecps.optioncoordination.Value = "N"
    End Sub

    ''' <summary>
    ''' Retourne les infos associées à un paramètres
    ''' </summary>
    ''' <param name="parametre"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getParametre(parametre As PARAMETRES_GENERAUX) As PARAM_DBGRID_ligne
        Return mmain.getParametre(parametre)
    End Function

    ''' <summary>
    ''' Retourne une liste de tous les paramètres valides
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListeParametres() As List(Of PARAM_DBGRID_ligne)
        Dim lignes As New List(Of PARAM_DBGRID_ligne)
        ' Only parameters 1 to 12 are listed; a PARAMETRES_GENERAUX value outside that range
        ' must be added here.
        For c As Integer = 1 To 12
            Dim ligne As PARAM_DBGRID_ligne = getParametre(c)
            lignes.Add(ligne)
        Next
        Return lignes
    End Function

    ''' <summary>
    ''' Permet de déterminer, à la date de la prestation + 2 prestations suivantes, si un tiers payant AMO et/ou AMC est actif
    ''' </summary>
    ''' <param name="tpAMO"></param>
    ''' <param name="tpAMC"></param>
    ''' <remarks></remarks>
    Public Sub determineTPACS(ByRef tpAMO As Boolean, ByRef tpAMC As Boolean)
        TPACS.determineTPACS(tpAMO, tpAMC)
    End Sub

    ''' <summary>
    ''' Permet de déclarer une option tiers payant Acs (AMO et/ou AMC)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setOptionTpAcs(tpAcsCoordonneParAmo As Boolean)
        If tpAcsCoordonneParAmo Then
            ' The key is prefixed with field 8 of the current situation, so each situation has
            ' its own option: 0 when coordinated by the AMO, 1 otherwise. optionTPACS is set
            ' too, so the running session sees the change without rereading the ini file.
            WritePrivateProfileString("options", situcps(situec).Fields(8) & "optionTPACS", "0", tcecini)
            optionTPACS = 0
        Else
            WritePrivateProfileString("options", situcps(situec).Fields(8) & "optionTPACS", "1", tcecini)
            optionTPACS = 1
        End If
    End Sub

    ''' <summary>
    ''' Permet de compacter la base de données (méthode de compactage depuis un décallage vers le répertoire temporaire windows
    ''' </summary>
    ''' <param name="erreurCompactage">Erreur retournée dans le cas d'une erreur</param>
    ''' <returns>True si le compactage s'est bien déroulé. False sinon. L'erreur 'erreurCompactage' est renseigné dans le cas d'un 'False'</returns>
    ''' <remarks></remarks>
    Public Function compacterBaseDeDonnees(ByRef erreurCompactage As Boolean) As Boolean
        ' The three connections are closed before the file at baseenvoi is touched. None of
        ' them is reopened here and bdd is left as Nothing, so the caller must reopen the
        ' databases before any other call that uses them.
        bdd.Close()
        bdd = Nothing
        base_envoi.Close()
        base_brouillon.Close()
        ' Errors in the closes above are not trapped and reach the caller. From here until the
        ' copy is done, a failure leaves baseenvoi as it was and sets erreurCompactage to
        ' False.
        On Error GoTo erreur0
        Log(vbTab & "Copie de " & baseenvoi & " vers " & GetWindowsTempDir() & "tmp.mdb")
        FileCopy(baseenvoi, GetWindowsTempDir() & "tmp.mdb")
        ' From here on, baseenvoi is being deleted or rebuilt. A failure sets erreurCompactage
        ' to True, and the full data may then exist only in tmp.mdb in the Windows temp
        ' directory.
        On Error GoTo erreur1
        Log(vbTab & "Suppression de " & baseenvoi)
        ' CompactDatabase fails when its target already exists, so the original is deleted
        ' before compaction, not after.
        Kill(baseenvoi)
        Log(vbTab & "Compactage de " & GetWindowsTempDir() & "tmp.mdb vers " & baseenvoi)
        ' Compaction reads the temp copy and writes a new file at the original path.
        UpgradeSupport.DAODBEngine_definst.CompactDatabase(GetWindowsTempDir() & "tmp.mdb", baseenvoi)
        Log(vbTab & "Suppression de " & GetWindowsTempDir() & "tmp.mdb")
        Kill(GetWindowsTempDir() & "tmp.mdb")
        ' On success erreurCompactage is not written, so it keeps whatever value the caller
        ' passed in.
        Return True
erreur0:
        Log("ERREUR " & Err.Number & " (" & ErrorToString() & ")")
        erreurCompactage = False
        Return False
erreur1:
        Log("ERREUR " & Err.Number & " (" & ErrorToString() & ")")
        erreurCompactage = True
        Return False
    End Function

    ''' <summary>
    ''' Permet de réinitialiser la connexion à la base de données. Utile notamment lorsque deux applications partagent via un réseau la même base de données
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub refresh_bdd()
        ' dbRefreshCache makes the DAO engine write pending changes and reload its cache, so
        ' rows written by another process to the shared file become visible.
        UpgradeSupport.DAODBEngine_definst.Idle(DAO.IdleEnum.dbRefreshCache)
    End Sub

    ''' <summary>
    ''' Permet de lancer la génération des jours fériés
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub genererJoursFeries()
        mJoursFeries.genererJoursFeries()
    End Sub

    ''' <summary>
    ''' Permet de supprimer un jour férié dans la base à partir de son identifiant
    ''' </summary>
    ''' <param name="identifant"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function supprimerJourFerie(identifant As String) As Boolean
        Return mJoursFeries.supprimerJourFerie(identifant)
    End Function

    ''' <summary>
    ''' Permet d'ajouter une date de jour férié
    ''' </summary>
    ''' <param name="dateJour"></param>
    ''' <remarks></remarks>
    Public Sub ajouterJourFerie(dateJour As Date)
        mJoursFeries.ajouterJourFerie(dateJour)
    End Sub

    Public Function getNextIdFse() As Integer
        ' The next code is the largest SDES_CODE plus one. Nothing is reserved, so the number
        ' holds only until another row is stored.
        sqlstr = "select max(SDES_CODE) as [maxid] from stockage_DES"
        Return zerosinull(bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot).Fields("maxid")) + 1
    End Function

    ''' <summary>
    ''' Affecte l'identité d'un brouillon. Le numéro obtenu est ensuite à utiliser pour charger un brouillon
    ''' </summary>
    ''' <returns>Identité du brouillon</returns>
    ''' <remarks></remarks>
    Public Function stockage_saisie_brouillon() As Integer
        Return mbrouillon.stockage_saisie_brouillon()
    End Function

    ''' <summary>
    ''' Permet de charger un brouillon précédemment identifié par un appel à 'stockage_saisie_brouillon' (dans la même application ou dans une autre application TransCAM)
    ''' </summary>
    ''' <param name="codeb">Code obtenu par un appel à 'stockage_saisie_brouillon'</param>
    ''' <remarks></remarks>
    Public Sub charger_brouillon(ByRef codeb As Integer)
        ' codeb must come from stockage_saisie_brouillon. The draft is read before the FSE is
        ' rebuilt from it.
        lire_brouillon(codeb)
        charger_fse_brouillon(codeb)
    End Sub

    ''' <summary>
    ''' Permet de créer un fichier de configuration depuis le lecteur vitale physique (sauvegarde d'informations de la carte vitale, des cartes professionnels de santé, etc....
    ''' </summary>
    ''' <param name="pFileName">Nom complet du fichier dans lequel on exporte les informations du lecteur</param>
    ''' <remarks></remarks>
    Public Sub CréerFichierConfiguration(ByRef pFileName As String)
        InterfaceSSV.CréerFichierConfiguration(pFileName)
    End Sub

    ''' <summary>
    ''' Permet de créer un fichier au format MIF
    ''' </summary>
    ''' <param name="pFileName">Nom complet du fichier dans lequel on exporte les informations du lecteur</param>
    ''' <remarks></remarks>
    Public Sub CréerFichierMIF(ByRef pFileName As String)
        InterfaceSSV.CréerFichierMIF(pFileName)
    End Sub

    ''' <summary>
    ''' Retourne l'état du parcours de soins en cours. Permet à un logiciel tiers de savoir si le parcours est géré et si le libelle est bien declare
    ''' </summary>
    ''' <param name="caption_mt">Chaine de caractère contenant le nom déclaré du médecin traitant et non choisi</param>
    ''' <remarks></remarks>
    Public Function get_parcours_de_soins(caption_mt As String) As ParcoursDeSoin
        Return mparcoursdesoins.get_parcours_de_soins(caption_mt)
    End Function

    ''' <summary>
    ''' Retourne la liste des couples de parcours de soins pour un bénéficiaire
    ''' </summary>
    ''' <param name="valeur_a_afficher">Retour de la valeur actuelle (case à cocher parcours de soins)</param>
    ''' <param name="valeur_actuelle">Valeur issue de la base de données (case à cocher parcours de soins)</param>
    ''' <param name="choix_medecin_traitant">Quel médecin traitant est associé</param>
    ''' <param name="choix_autre_medecin_traitant">Quel autre médecin traitant</param>
    ''' <param name="en_AME"></param>
    ''' <param name="enRegimeAt08">Régime AT 08 à positionner à True si en accident de travail, False sinon</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListeParcours(ByRef valeur_a_afficher As String, valeur_actuelle As String,
                                  choix_medecin_traitant As Boolean, choix_autre_medecin_traitant As Boolean,
                                  en_AME As Boolean, enRegimeAt08 As Boolean, date_fse As String) As List(Of String)
        Return mparcoursdesoins.getListeParcours(valeur_a_afficher, valeur_actuelle, choix_medecin_traitant, choix_autre_medecin_traitant, en_AME, enRegimeAt08, date_fse)
    End Function

    ''' <summary>
    ''' Permet de déclaré si l'on veut (checkJeMt, checkdeclmt, checkpasmt) ou non un parcours de soins.
    ''' </summary>
    ''' <param name="checkJeMt"></param>
    ''' <param name="checkdeclmt"></param>
    ''' <param name="checkpasmt"></param>
    ''' <param name="en_AME"></param>
    ''' <param name="regimeAt">Régime de l&apos;assuré</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function gere_top_parcours(checkJeMt As Boolean, checkdeclmt As Boolean, checkpasmt As Boolean, en_AME As Boolean, regimeAt As String, dateFeuilleDeSoins As String) As Boolean
        Return mparcoursdesoins.gere_top_parcours(checkJeMt, checkdeclmt, checkpasmt, en_AME, regimeAt, dateFeuilleDeSoins)
    End Function

    ''' <summary>
    ''' Retourne une liste simplifiée d'appareils
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListeAppareils(ByRef libelleAppareilCourant As String) As List(Of String)
        Return mAppareils.getListeAppareils(libelleAppareilCourant)
    End Function

    ''' <summary>
    ''' Retourne des informations complémentaires pour un appareil
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getAppareil(index As Integer) As tAppareil
        Return mAppareils.getAppareil(index)
    End Function

    ''' <summary>
    ''' Permet de déterminer si un appareil existe déjà. Utile avant l'ajout d'un nouvel appareil
    ''' </summary>
    ''' <param name="libelle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function appareilExiste(libelle As String) As Boolean
        Return mAppareils.appareilExiste(libelle)
    End Function

    ''' <summary>
    ''' Permet de mettre à jour les informations d'un appareil
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="parametresAppareil"></param>
    ''' <remarks></remarks>
    Public Sub majappareil(index As Integer, parametresAppareil As tAppareil)
        mAppareils.majappareil(index, parametresAppareil)
    End Sub

    ''' <summary>
    ''' Permet de supprimer un type d'appareil
    ''' </summary>
    ''' <param name="index"></param>
    ''' <remarks></remarks>
    Public Sub supprimerAppareil(index As Integer)
        mAppareils.supprimerAppareil(index)
    End Sub

    ''' <summary>
    ''' valeur and libelle are items 0 and 1 of a TB13-1 entry.
    ''' </summary>
    Public Structure infosRegroupement
        Public valeur As String
        Public libelle As String
    End Structure

    ''' <summary>
    ''' Retourne la liste des types de regroupement valides
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListeRegroupements() As List(Of infosRegroupement)
        ' Lists the grouping types from reference table TB13-1 that are valid at today's date,
        ' given as yyyymmdd.
        Dim dateToday As String = VB6.Format(Now, "yyyymmdd")
        Dim tDateJour As String

        Dim Groupe As New GroupeSV()

        ' Any error reported by TrapSSVError returns Nothing, not an empty list, so callers
        ' must test for Nothing.
        Dim res As Integer = FISISV_SRT_CommencerZoneEntree()
        Dim CR As Integer = res
        Dim NumSeg As Short = -1
        Dim Zone_CodeErreur As String = ""
        If TrapSSVError(res, NumSeg, Zone_CodeErreur) Then
            Return Nothing
        End If

        ' Zone_CodeErreur is reused to pass the table name, then cleared before the error
        ' trap.
        Zone_CodeErreur = "TB13-1"
        res = FISISV_SRT_ConsulterDonnee(Zone_CodeErreur, dateToday)
        CR = res
        NumSeg = -1
        Zone_CodeErreur = ""
        If TrapSSVError(res, NumSeg, Zone_CodeErreur) Then
            Return Nothing
        End If

        Dim lignes As List(Of infosRegroupement) = New List(Of infosRegroupement)
        Dim i As Integer = 0
        ' Reads entry i until the call returns -4. Entries returning 3130 are skipped but
        ' still advance i.
        While res <> -4
            ' The native call writes into the string, so a new 1000-character buffer is
            ' allocated for each entry, matching the size argument.
            tDateJour = New String(" "c, 1000)
            res = FISISV_RecupStruct(i, tDateJour, 1000)
            If res <> -4 Then
                If res <> 3130 Then
                    Groupe.Buffer = tDateJour
                    Dim inforegroupement As New infosRegroupement
                    ' Item 0 of the bloc is the value and item 1 its label.
                    inforegroupement.valeur = Groupe.Champ(0)
                    inforegroupement.libelle = Groupe.Champ(1)
                    lignes.Add(inforegroupement)
                End If
                i = i + 1
            End If
        End While
        Return lignes
    End Function


    ''' <summary>
    ''' Retourne la liste des choix possibles pour les choix associés au détail d'un acte
    ''' </summary>
    ''' <param name="erreur">Envoi une erreur si la liste n'est pas valide</param>
    ''' <param name="typeChoix"></param>
    ''' <param name="datePrestation"></param>
    ''' <param name="dateReference"></param>
    ''' <param name="nomActeCcam"></param>
    ''' <param name="code_activite"></param>
    ''' <param name="pActe"></param>
    ''' <param name="pActivite"></param>
    ''' <param name="mod1"></param>
    ''' <param name="mod2"></param>
    ''' <param name="mod3"></param>
    ''' <param name="mod4"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListeChoix(ByRef erreur As Boolean, typeChoix As typeChoixDetails, datePrestation As String, dateReference As String, nomActeCcam As String, code_activite As String, pActe As String, pActivite As String, mod1 As String, mod2 As String, mod3 As String, mod4 As String) As List(Of choixDetail)
        Return mControlesCCAM.getListeChoix(erreur, typeChoix, datePrestation, dateReference, nomActeCcam, code_activite, pActe, pActivite, mod1, mod2, mod3, mod4)
    End Function

    ''' <summary>
    ''' Retourne la liste des choix possibles pour les choix du détail courant
    ''' </summary>
    ''' <param name="typeChoix"></param>
    ''' <remarks></remarks>
    Public Function getListeChoixNgap(typeChoix As typeChoixDetailsNGAP) As List(Of choixDetail)
        Dim liste As New List(Of choixDetail)
        ' Value is the code kept for the line and label is the text shown; any other typeChoix
        ' returns an empty list.
        Select Case typeChoix
            Case typeChoixDetailsNGAP.JUSTIFICATIF_EXONERATION
                liste.Add(New choixDetail("Pas d'exonération", "0", True))
                liste.Add(New choixDetail("Soins particuliers exonérés", "3", True))
                liste.Add(New choixDetail("Soins relatifs aux ALD", "4", True))
                liste.Add(New choixDetail("Assuré ou bénéficiaire exonéré", "5", True))
                liste.Add(New choixDetail("Régimes spéciaux (Mines, SNCF)", "6", True))
                liste.Add(New choixDetail("Dispositif prévention en maladie", "7", True))
                liste.Add(New choixDetail("Fonds National de Solidarité (FSV)", "9", True))
            Case typeChoixDetailsNGAP.COMPLEMENT_PRESTATION
                liste.Add(New choixDetail("Nuit", "N", True))
                liste.Add(New choixDetail("Dimanche Jour férié", "F", True))
                liste.Add(New choixDetail("Urgence", "U", True))
        End Select
        Return liste
    End Function

    Public Structure tModificateurs
        Public code_modificateur As String
        Public libelle_modificateur As String
    End Structure

    ''' <summary>
    ''' Retourne la liste des modificateurs possibles pour l'acte et l'activité associés
    ''' </summary>
    ''' <param name="DateReference"></param>
    ''' <param name="CodeActe"></param>
    ''' <param name="codeactivite"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getModificateursCompatibles(DateReference As Date, CodeActe As String, codeactivite As String) As List(Of tModificateurs)
        Return mControlesCCAM.getModificateursCompatibles(DateReference, CodeActe, codeactivite)
    End Function

    ''' <summary>
    ''' Retourne la liste des actes autorisés pour la spécialité du praticien
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListeActesSpecialite(Optional justeNomActe As Boolean = False) As List(Of String)
        Dim liste As New List(Of String)

        ' The specialty code goes through CDbl, Str and Trim: '01' becomes 1, then ' 1', then
        ' '1', so it is compared without leading zeros. The four FERIE/NUIT codes and rows
        ' flagged pasliste are left out.
        sqlstr = "select * from saisie_actes" & posteuro & " where (specialite='" & Trim(Str(CDbl(situcps(situec).Fields(13)))) & "' or specialite='ALL') and acte_saisi<>'FERIE' and acte_saisi<>'NUIT' and acte_saisi<>'FERIESFI' and acte_saisi<>'NUITSFI' and pasliste = false order by acte_saisi"
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rs.EOF And rs.BOF Then
            GoTo fin
        End If
        Do While Not rs.EOF
            If videsinull(rs.Fields("acte_saisi")) <> "" Then
                If justeNomActe Then
                    liste.Add(videsinull(rs.Fields("acte_saisi")))
                Else
                    ' An empty posteuro selects the franc table and the ' F.' suffix; any
                    ' other suffix selects that table and ' E.'. A line reads as the act code,
                    ' a tab, then a price such as '23.00 E.'.
                    If posteuro = "" Then
                        liste.Add(videsinull(rs.Fields("acte_saisi")) & vbTab & VB6.Format(zerorsinull(rs.Fields("prix_acte")), "#######0.00") & " F.")
                    Else
                        liste.Add(videsinull(rs.Fields("acte_saisi")) & vbTab & VB6.Format(zerorsinull(rs.Fields("prix_acte")), "#######0.00") & " E.")
                    End If
                End If

            End If
            rs.MoveNext()
        Loop
fin:
        rs.Close()
        rs = Nothing

        Return liste
    End Function

    ''' <summary>
    ''' Permet de reconvertir les numéros de prestation (changement de numérotation des prestations)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub renumeroterPrestations()
        Dim rs As DAO.Recordset = Nothing
        Dim i As Integer = 0

        sqlstr = "select * from prixprest" & posteuro & " order by numero"
        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If
        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.EOF And rs.BOF Then
            GoTo fin
        End If
        ' Numbers are reassigned 1, 2, 3… in the current numero order, and only rows whose
        ' number changes are written. For example, 1, 2, 5, 9 becomes 1, 2, 3, 4.
        Do While Not rs.EOF
            i = i + 1
            If rs.Fields("numero").Value <> i Then
                rs.Edit()
                rs.Fields("numero").Value = i
                rs.Update()
            End If
            rs.MoveNext()
        Loop
fin:
        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Retourne les informations associées à la saisie d'un exécutant
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getExecutantSaisie() As Strfse.executant
        ' Returns the executant of the current entry line indc.
        Return Strfse.saisiefse(indc).executantligne
    End Function

    ''' <summary>
    ''' Permet de vérifier si un modificateur existe dans la liste des modificateurs retournés par un appel à 'getModificateursCompatibles'
    ''' </summary>
    ''' <param name="listeModificateurs">Liste de résultats obtenus par un appel aux fonctions 'getModificateursCompatibles'</param>
    ''' <param name="modificateur">Modificateur à vérifier</param>
    ''' <returns>True si le modificateur est correct. False sinon. Libelle contiendra le libellé associé au modificateur </returns>
    ''' <remarks></remarks>
    Public Function verifierModificateur(ByRef listeModificateurs As List(Of tModificateurs), ByRef modificateur As String, ByRef libelle As String) As Boolean
        Return RC3(listeModificateurs, modificateur, libelle)
    End Function

    ''' <summary>
    ''' Permet d'importer un fichier de complémentaires
    ''' </summary>
    ''' <param name="dlgCommonDialog"></param>
    ''' <param name="bdd">base de données</param>
    ''' <param name="wfichier">Nom du fichier</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function importtablecomplementairesGIE(ByRef dlgCommonDialog As OpenFileDialog, ByRef bdd As DAO.Database, ByRef wfichier As String, ByRef listeComplementaires As List(Of frecord)) As Boolean
        ' The list is cleared first, so a failed import returns it empty. Rows come from the
        ' 1-based wrecord array, entries 1 to nblignesw.
        listeComplementaires.Clear()
        If majcsv.importtablecomplementairesGIE(dlgCommonDialog, bdd, wfichier) Then
            For j As Integer = 1 To nblignesw
                listeComplementaires.Add(wrecord(j))
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Permet d'importer un fichier de regroupement
    ''' </summary>
    ''' <param name="dlgCommonDialog"></param>
    ''' <param name="bdd">base de données</param>
    ''' <param name="wfichier">Nom du fichier</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function importtableregroupementGIE(ByRef dlgCommonDialog As OpenFileDialog, ByRef bdd As DAO.Database, ByRef wfichier As String, ByRef listeRegroupement As List(Of frecordc)) As Boolean
        listeRegroupement.Clear()
        If majcsv.importtableregroupementGIE(dlgCommonDialog, bdd, wfichier) Then
            For j As Integer = 1 To nblignesw
                ' wActionAlt starts equal to waction for each imported row.
                wrecordc(j).wActionAlt = wrecordc(j).waction
                listeRegroupement.Add(wrecordc(j))
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Retourne le libellé d'un organisme destinataire de la factuartion
    ''' </summary>
    ''' <param name="regime"></param>
    ''' <param name="caisse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getLibelleOrganismeDestinataire(regime As String, caisse As String) As String
        ' Val turns régime and caisse into numbers, so '01' matches 1 and non-numeric text
        ' becomes 0. No matching row returns an empty string.
        sqlstr = "select * from orgadest where regime=" & CStr(Val(regime)) & " and caisse=" & CStr(Val(caisse))

        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.EOF And rs.BOF Then

            Return ""
        Else

            Dim str As String = videsinull(rs.Fields("libelle"))
            rs.Close()
            rs = Nothing

            Return str
        End If
    End Function

    ''' <summary>
    ''' Selects which ini keys and practitioner column activerLogiciel uses.
    ''' </summary>
    Public Enum logiciel
        IxraNix
        Ag2035
    End Enum

    ''' <summary>
    ''' Permet de faire apparaitre un logiciel non déjà ouvert
    ''' </summary>
    ''' <param name="log"></param>
    ''' <remarks></remarks>
    Public Sub activerLogiciel(log As logiciel)
        Dim chainec As String = ""
        Dim chainecl As String = ""

        sqlstr = "select * from praticien where idps=" & Trim(CStr(identtableprat)) & ""
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Without a row for the current practitioner, nothing is launched.
        If rs.EOF And rs.BOF Then
            GoTo fin_activerlogiciel
        Else
            rs.MoveFirst()
        End If

        ' Profile strings are read into a 255-space buffer with a limit of 250, then cut to
        ' the returned length lu. IxraNix starts from the exeixranix path with the
        ' practitioner's chefini value appended; Ag2035 uses the cheag path from the
        ' practitioner row.
        chainecl = Space(255) : Dim lu As Integer
        Select Case log
            Case logiciel.IxraNix
                lu = GetPrivateProfileString("general", "exeixranix", "c:\ixranix\ixranix.exe", chainecl, 250, tcecini)
                chainecl = Left(chainecl, lu)
                chainec = Space(255)
                lu = GetPrivateProfileString("general", "titreixranix", "IXRANIX - Poste", chainec, 250, tcecini)
                shellactivate(chainecl + " " + videsinull(rs.Fields("chefini")), Left(chainec, lu), 0, 3)
            Case logiciel.Ag2035
                lu = GetPrivateProfileString("general", "titreag2035", "Ag2035", chainecl, 250, tcecini)
                shellactivate(videsinull(rs.Fields("cheag")), Left(chainecl, lu), 1, 3)
        End Select


        rs.Close()
        rs = Nothing
fin_activerlogiciel:

    End Sub


    ''' <summary>
    ''' Permet de contrôler que le détail CCAM saisi dans la chaine 'detail' est correct. Si incorrect, la chaine 'detail' est corrigée et retourne false
    ''' </summary>
    ''' <param name="detail">Chaine contenant le détail CCAM</param>
    ''' <returns>Retourne False si le détail n'est plus le même. Si True, la fonction a validé le contrôle du détail CCAM</returns>
    ''' <remarks></remarks>
    Public Function controlePrestaDetailCCAM(ByRef detail As String) As Boolean
        Return controleprestadetCCAM(detail)
    End Function

    ''' <summary>
    ''' Effectue des contrôles de saisie sur l&apos;exécutant principal
    ''' </summary>
    ''' <param name="infosExecutant"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function controles_executant(infosExecutant As Strfse.executant) As Short
        Dim rse As DAO.Recordset

        ' An executant with no identification skips every check and is accepted.
        If Trim(infosExecutant.numident & infosExecutant.cleident) <> "" Then

            If donnps.controlecle(infosExecutant.numident & infosExecutant.cleident) < 0 Then
                ' Failures show a message box and return -1; success returns 1, which
                ' validerDetail tests for.
                MsgBox("Identification exécutant ou clé invalide")
                Return -1
            End If

            ' Rejects an identification whose digits are all zero.
            If Convert.ToInt32(infosExecutant.numident & infosExecutant.cleident) = 0 Then
                MsgBox("Identification exécutant ou clé invalide")
                Return -1
            End If

            If Not IsNumeric(infosExecutant.specia) Then
                MsgBox("Spécialité exécutant invalide")
                Return -1
            End If

            If Not IsNumeric(infosExecutant.zonetarif) Then
                MsgBox("Zone tarifaire exécutant invalide")
                Return -1
            End If

            ' The executant is added only when a name is given and no row has the same
            ' identfac. An existing row is never updated.
            If infosExecutant.nomExecutant <> "" Then
                rse = bdd.OpenRecordset("select * from executants where identfac ='" & Replace(infosExecutant.numident, "'", "''") _
                                 & "' order by identfac", DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rse.EOF And rse.BOF Then
                    rse.AddNew()
                    rse.Fields("identfac").Value = infosExecutant.numident
                    rse.Fields("cleidentfac").Value = infosExecutant.cleident
                    rse.Fields("specialite").Value = infosExecutant.specia
                    rse.Fields("zonetarif").Value = infosExecutant.zonetarif
                    rse.Fields("nomexecutant").Value = infosExecutant.nomExecutant
                    rse.Fields("modeexercice").Value = infosExecutant.condexer
                    ' Val followed by format '0' stores an empty or non-numeric code as '0'.
                    rse.Fields("codeconvention").Value = VB6.Format(Val(infosExecutant.codeconv), "0")
                    rse.Update()
                End If
                rse.Close()
                rse = Nothing
            End If
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Retourne la liste des forcages
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getTabForcages() As tForcages()
        Return tForcages_Renamed
    End Function

    ''' <summary>
    ''' Retourne une liste de champs contenant une liste de contrôles
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getListeForcages() As List(Of tControles)
        Dim champsAvecErreurs As New List(Of tControles)
        ' tForcages_Renamed is 1-based up to nForcages. Each entry points to a CCAM line
        ' (Wligne) and a control index on that line; the returned entries have Texte set to
        ' the forcing label.
        For j As Integer = 1 To nForcages
            Dim champErreur As tControles = facfse.wprestCCAM(tForcages_Renamed(j).Wligne).tControles_Renamed(tForcages_Renamed(j).controle)
            champErreur.Texte = tForcages_Renamed(j).libelle
            champsAvecErreurs.Add(champErreur)
        Next
        Return champsAvecErreurs
    End Function

    ''' <summary>
    ''' Permet de forcer un contrôle
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setForcage(indexForcage As Integer, force As Boolean)
        ' indexForcage uses the same 1-based numbering as getListeForcages.
        facfse.wprestCCAM(tForcages_Renamed(indexForcage).Wligne).tControles_Renamed(tForcages_Renamed(indexForcage).controle).Force = force
    End Sub

    Public Sub PositionnerErreurs(ByRef debut As Short, ByRef fin As Short)
        SPrestLib.PositionnerErreurs(debut, fin)
    End Sub

    Public Sub SupprimerErreurs(ByRef posDeb As Short)
        SPrestLib.SupprimerErreurs(posDeb)
    End Sub

    Public Sub SupprimerDecSais(ByRef posDeb)
        SPrestLib.SupprimerDecSais(posDeb)
    End Sub

    ''' <summary>
    ''' Permet de contrôler la cohérence d'un détail CCAM et si ce détail est validé, de reporter ses informations sur la saisie liée à la feuille de soins en cours.
    ''' </summary>
    ''' <param name="datePrestation">Date de la prestation facturée à contrôler</param>
    ''' <param name="auCabinet">True si la prestation est facturée en cabinet, False si facturée hors cabinet</param>
    ''' <param name="lieuExercice">Lieu d&apos;exercice</param>
    ''' <param name="identReseau">Identifiant optionnel de réseau</param>
    ''' <param name="infosExecutant">Description de l'exécutant principal facturant la prestation</param>
    ''' <param name="indexAppareil">Index de l&apos;appareil associé</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function validerDetail(datePrestation As Date, auCabinet As Boolean, lieuExercice As String, identReseau As String, infosExecutant As Strfse.executant, indexAppareil As Integer) As Boolean
        ' The FORCAGE_DEBUG/ControleDetailOK ini key skips every control and stores the detail
        ' as valid.
        If GetPrivateProfileint("FORCAGE_DEBUG", "ControleDetailOK", 0, tcecini) <> 0 Then
            DET_StockageTravail()
            res = 1
        Else
            ' res is not a local variable here. The controls run in the order CCAM, executant,
            ' NGAP, and each runs only when the previous one returned 1.
            res = mControlesCCAM.controle_detailCCAM(datePrestation, auCabinet)
            If res = 1 Then
                res = controles_executant(infosExecutant)
            End If
            If res = 1 Then
                res = controle_detailNGAP(datePrestation)
            End If
            If res = 1 Then

                Dim poursuit As Boolean = True

                ' Unaccepted forcings open the choice dialog once. If they are still not accepted,
                ' the values below are not copied into the line and the detail is refused.
                If nForcages > 0 Then
                    If Not forcageOK() Then
                        interface_librairie.afficheChoixForcage()
                        If Not forcageOK() Then
                            poursuit = False
                            res = 0
                        End If
                    End If
                End If


                If poursuit Then
                    ' The executant and place values are written to line indc only after all
                    ' controls pass. ald and lieuexec take the working values wald and
                    ' wlieuexec.
                    saisiefse(indc).executantligne.numident = infosExecutant.numident
                    saisiefse(indc).executantligne.cleident = infosExecutant.cleident
                    saisiefse(indc).executantligne.specia = infosExecutant.specia
                    saisiefse(indc).executantligne.zonetarif = infosExecutant.zonetarif
                    saisiefse(indc).executantligne.condexer = infosExecutant.condexer
                    saisiefse(indc).executantligne.codeconv = infosExecutant.codeconv
                    saisiefse(indc).executantligne.RPPS = infosExecutant.RPPS
                    saisiefse(indc).executantligne.structure_Renamed = infosExecutant.structure_Renamed
                    saisiefse(indc).lieuexercice = lieuExercice
                    saisiefse(indc).identreseau = identReseau
                    saisiefse(indc).ald = saisiefse(indc).wald
                    saisiefse(indc).lieuexec = saisiefse(indc).wlieuexec
                    DET_StockageTravail()

                End If
            End If

        End If
        If res = 1 Then
            ' -1 means no device; any other value indexes listeIdentifiantsAppareils.
            If indexAppareil > -1 Then
                saisiefse(indc).appasaisi = listeIdentifiantsAppareils(indexAppareil)
            End If
            forclost = 0
            Return True
        Else
            Return False
        End If
    End Function

    Public Function getListeCorrespondants(nom As String, codePostal As String) As List(Of strCorrespondants)
        Dim first As Boolean = True

        ' Both criteria are prefix matches using the Jet wildcard '*'.
        sqlstr = "Select * from annuaireCSV where "

        If codePostal <> "" Then
            sqlstr = sqlstr + "[code postal] Like '" + PrepareForSQL(codePostal) + "*'"
            first = False
        End If

        If nom <> "" Then
            If Not first Then sqlstr = sqlstr + " and "
            sqlstr = sqlstr + "nom like '" + PrepareForSQL(nom) + "*'"
            first = False
        End If

        ' With neither criterion, every correspondent is listed.
        If first Then sqlstr = "Select * from annuaireCSV"
        sqlstr = sqlstr + " order by [code postal], nom, prenom"

        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' No match returns Nothing rather than an empty list.
        If (rs.BOF And rs.EOF) Then
            Return Nothing
        End If

        Dim listeDesCorrespondants As New List(Of strCorrespondants)
        While Not rs.EOF
            ' At most 25000 rows are loaded. Beyond that a message is shown and the partial
            ' list is returned.
            If listeDesCorrespondants.Count >= 25000 Then
                MsgBox("Toutes les lignes n'ont pu être chargées ... réduisez les critères de selection")
                Exit While
            End If

            Dim liste As New strCorrespondants
            liste.civilite = videsinull(rs.Fields("civilite"))
            liste.nom = videsinull(rs.Fields("nom"))
            liste.prenom = videsinull(rs.Fields("prenom"))
            liste.codePostal = videsinull(rs.Fields("code postal"))
            liste.commune = videsinull(rs.Fields("commune"))
            liste.fonction = videsinull(rs.Fields("fonction"))
            liste.service = videsinull(rs.Fields("service"))
            liste.caisse = videsinull(rs.Fields("caisse"))
            liste.telephone = videsinull(rs.Fields("telephone"))
            liste.email = videsinull(rs.Fields("email"))
            liste.fax = videsinull(rs.Fields("fax"))
            listeDesCorrespondants.Add(liste)
            rs.MoveNext()
        End While

        Return listeDesCorrespondants
    End Function

    ''' <summary>
    ''' Retourne la version de la DLL SSV
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getVersionDLL() As Integer
        Return FISISV_VersionNumber()
    End Function

    ''' <summary>
    ''' Permet de mettre à jour l'horloge contenue dans le lecteur
    ''' </summary>
    ''' <param name="d">Nouvelle date et heure</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function majDateLecteur(d As Date) As String
        ' The format gives 12 characters, from year to minutes, matching the length passed
        ' next.
        Dim sDate As String = VB6.Format(d, "YYYYMMDDhhnn")
        Dim res As Integer = FISISV_MajDateLecteur(mmain.G_resVitale, sDate, 12)
        Dim chainerr As String = ""
        Select Case res
            Case 4
                chainerr = "Lecteur en cours d'utilisation"
            Case 8
                chainerr = "Lecteur en cours d'utilisation"
            Case 64
                chainerr = "Lecteur réinitialisé"
            Case 512
                chainerr = "Erreur de communication avec le lecteur"
            Case 1024
                chainerr = "Erreur de communication avec le lecteur"
            Case 61474
                chainerr = "Lecteur en cours d'utilisation"
            Case 61586
                chainerr = "Opération de mise à jour annulée par l'utilisateur"
            ' 0 is success and returns an empty string. Unlisted codes are returned as
            ' Str(res), which starts with a space for positive values.
            Case 0
            Case Else
                chainerr = Str(res)
        End Select
        Return chainerr

    End Function

    ''' <summary>
    ''' Permet de charger une application dans le lecteur vitale
    ''' </summary>
    ''' <param name="fileName">Fichier à charger dans le lecteur vitale.</param>
    ''' <returns>True si le chargement réussit. False sinon.</returns>
    ''' <remarks></remarks>
    Public Function chargementLogicielLecteur(fileName As String) As Boolean
        Dim paramDep As String = Chr(1) & Chr(255) & Chr(255)
        Dim res As Integer = FISISV_ChargerApplication(G_resVitale, paramDep, "", fileName)
        Dim CR As Integer = res
        Dim NumSeg As Short = -1
        Dim Zone_CodeErreur As String = ""
        ' The return of TrapSSVError is not used; any non-zero res gives False.
        TrapSSVError(CR, NumSeg, Zone_CodeErreur)
        If res <> 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Efface des données TLA
    ''' </summary>
    ''' <param name="param">Paramètre de type de données</param>
    ''' <param name="identifiantPraticien">Identifiant du praticien pour lequel on souhaite effacer des données</param>
    ''' <remarks></remarks>
    Public Sub effacerTLA(param As String, identifiantPraticien As String)
        ' Needs both reader handles and the stored PIN codepin.
        Dim resT As Integer = FISISV_TLA_EffacerTLA(G_resCPS, G_resVitale, codepin, identifiantPraticien, param)
        Dim CR As Integer = resT, NumSeg As Short = -1
        Dim Zone_CodeErreur As String = ""
        If TrapSSVError(resT, NumSeg, Zone_CodeErreur) Then
            Return
        End If
    End Sub

    ''' <summary>
    ''' Permet de sauvegarder les référentiels actuellement chargés
    ''' </summary>
    ''' <param name="commentaire">Le commentaire est tronqué pour ne pas posséder plus de 200 caractères</param>
    ''' <returns>En cas d&apos;erreur, retourne False, Sinon True</returns>
    ''' <remarks></remarks>
    Public Function sauvegarderReferentielCCAM(commentaire As String) As Boolean
        ' Truncated to 200 characters before the native call.
        commentaire = Left(commentaire, 200)
        Dim res As Integer = FISISV_SRT_SauvegarderReferentiel(commentaire)
        Dim CR As Integer = res, NumSeg As Short = -1
        Dim Zone_CodeErreur As String = ""
        If TrapSSVError(res, NumSeg, Zone_CodeErreur) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Permet d&apos;afficher un choix de régions
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub afficherChoixRegion()
        Dim f As New ChoixRegion()
        f.ShowDialog()
        f.Close()
    End Sub

    ''' <summary>
    ''' Permet de décoder une chaine encodée sous Base64. Cette fonction doit être utilisée dans le cas d&apos;un envoi de mails SMTP
    ''' </summary>
    ''' <param name="base64String"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function base64DecodeSMTP(base64String As String) As String
        Return Base64Decode(base64String)
    End Function

    ''' <summary>
    ''' Permet d&apos;encoder une chaine sous Base64. Cette fonction doit être utilisée dans le cas d&apos;un envoi de mails SMTP
    ''' </summary>
    ''' <param name="inData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Base64EncodeSMTP(ByRef inData As String) As String
        Return Base64Encode(inData)
    End Function

    ''' <summary>
    ''' Réalise une mise à jour dans la base de données à partir d&apos;une base passée en argument de la fonction
    ''' </summary>
    ''' <param name="baseRef">Chemin de la base de maj</param>
    ''' <param name="baseEnCours">Chemin de la base actuelle</param>
    ''' <param name="captionARemplir">Contrôle sur lequel on affiche le suivi des traitements</param>
    ''' <param name="typeMaj">Type de mise à jour</param>
    ''' <param name="specialitepspourmajbaseref">Spécialité pour la mise à jour</param>
    ''' <remarks></remarks>
    Public Sub majBasesReference(baseRef As String, baseEnCours As String, ByRef captionARemplir As Control, typeMaj As Short, specialitepspourmajbaseref As Short)
        majbasereference(baseRef, baseEnCours, captionARemplir, typeMaj, specialitepspourmajbaseref)
        ' The follow-up run depends on the module-level typemajbaseref, not on the typeMaj
        ' argument. 6 is followed by a pass of type 12, and 7 by a pass of type 13.
        Select Case typemajbaseref
            Case 6
                majbasereference(baseRef, baseEnCours, captionARemplir, 12, specialitepspourmajbaseref)
            Case 7
                majbasereference(baseRef, baseEnCours, captionARemplir, 13, specialitepspourmajbaseref)
        End Select
    End Sub

    ''' <summary>
    ''' Permet de convertir les touches issues du pavé numérique du clavier
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub conv_keyascii(ByRef e As KeyPressEventArgs)
        ' Maps the unshifted keys of a French AZERTY top row to digits, so figures can be
        ' typed without Shift. The tests run in order, and each one sees the character as
        ' already changed by the tests above it.
        Dim car As Integer
        car = Asc(e.KeyChar)

        If e.KeyChar = "=" Then e.KeyChar = "+"
        If e.KeyChar = "à" Then e.KeyChar = "0"
        If e.KeyChar = "ç" Then e.KeyChar = "9"
        If e.KeyChar = "_" Then e.KeyChar = "8"
        If e.KeyChar = "è" Then e.KeyChar = "7"
        ' The minus key becomes 6 only when moinsnumerique is False; otherwise a real minus
        ' sign is kept.
        If e.KeyChar = "-" And Not moinsnumerique Then e.KeyChar = "6"
        If e.KeyChar = "(" Then e.KeyChar = "5"
        If e.KeyChar = "'" Then e.KeyChar = "4"
        If e.KeyChar = """" Then e.KeyChar = "3"
        If e.KeyChar = """" Then e.KeyChar = "3"
        If e.KeyChar = "&" Then e.KeyChar = "1"
        ' Semicolon and comma both become a decimal point, and colon becomes a slash.
        If e.KeyChar = ";" Then e.KeyChar = "."
        If e.KeyChar = ":" Then e.KeyChar = "/"
        If e.KeyChar = "," Then e.KeyChar = "."
        If e.KeyChar = "é" Then e.KeyChar = "2"
        ' This mapping must stay after the minus test. If it ran earlier, a closing
        ' parenthesis would become '-' and then '6' when moinsnumerique is False.
        If e.KeyChar = ")" Then e.KeyChar = "-"
    End Sub


    ''' <summary>
    ''' Permet d&apos;afficher une fenêtre normalisée de maj des prestations NGAP
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub afficherMiseAJourExpressActeNGAP()
        Dim formMaj As New Formcreateacte()
        Dim dRes As DialogResult = formMaj.ShowDialog()
    End Sub

    ''' <summary>
    ''' Lance la mise à jour de la table NationaleDeBiologie
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub miseAJourTarifsTableNationaleDeBiologie()
        mbiolog.miseAJourTarifsTableNationaleDeBiologie()
    End Sub

    ''' <summary>
    ''' Edite un bordereau d’accompagnement des feuilles de soins électroniques (FSE) papier.
    ''' </summary>
    ''' <param name="Listefs">Grille contenant les FSE à imprimer.</param>
    ''' <param name="pdi">Boite de dialogue d’impression.</param>
    ''' <param name="titre">En-tête d&apos;impression. Par défaut null : un en-tête standard est construit. Les éléments possibles sont :
    ''' En ligne 1 :
    ''' - %date
    ''' - %page (numéro de la page où nous sommes dans le document) 
    ''' - %totalpages (nombre total de pages) 
    ''' - l&apos;utilisateur peut mettre un titre personnalisé 
    ''' En ligne 2 :
    ''' - Titre fixe propre à l&apos;utilisateur 
    ''' En ligne 3 :
    ''' - Titre fixe propre à l&apos;utilisateur</param>
    ''' <param name="lignesParPage">Nombre de lignes d&apos;impression.</param>
    ''' <param name="lignesParPagepaysage">Idem en mode Landscape (Paysage en français).</param>
    ''' <param name="police">Police par défaut (Arial).</param>
    ''' <param name="taille">Taille par défaut (10).</param>
    ''' <param name="tabsel">Permet de spécifier les lignes à imprimer (par défaut null , c&apos;est à dire que toutes les lignes non vides sont imprimées).</param>
    ''' <remarks></remarks>
    Public Function imprimerbordereauiris(ByRef Listefs As Fisigrille.Fisigrille, pdi As PrintDialog, Optional titre() As String = Nothing, Optional ByVal lignesParPage As Integer = 60, Optional ByVal lignesParPagepaysage As Integer = 45, Optional ByVal police As String = "Arial", Optional ByVal taille As Single = 10, Optional ByVal tabsel() As Boolean = Nothing) As Integer
        If titre Is Nothing Then
            ' Default header: CPS fields 5 and 6, then situation fields 8 and 9 in
            ' parentheses. %date, %page and %totalpages are placeholders filled in at print
            ' time.
            Dim titrePraticien As String = bloc1cps.Fields(5) & " " & bloc1cps.Fields(6) & " (" & situcps(situec).Fields(8) & situcps(situec).Fields(9) & ")"
            titre = {"%date     Bordereau d'accompagnement    titre   %page / %totalpages",
                titrePraticien, "REGLEMENT : AU PRATICIEN", "", ""}
        End If
        Return mimpgrid.imprimerbordereauiris(Listefs, pdi, titre, lignesParPage, lignesParPagepaysage, police, taille, typeselectionexport.selectionsurtableau, tabsel)
    End Function

    Public Sub imprimerZoneTexte(texte As String)
        mimpgrid.imprimerZoneTexte(texte)
    End Sub

    Public Sub imprimerLignesApercu(premiereLigne As Short)
        For ligne As Integer = premiereLigne To mi_maxlpage + 1
            aperculigne(mi_pageapercu.ligne(ligne), ligne - premiereLigne + 1)
        Next
    End Sub

    ''' <summary>
    ''' Edite directement la grille selon l&apos;état des cases cochées/décochés de tabsel.
    ''' </summary>
    ''' <param name="Gridreb">La Grille qui va être imprimée.</param>
    ''' <param name="tabsel">Le tableau de cases à cocher.</param>
    Public Sub impression_grille_selection(ByRef Gridreb As Fisigrille.Fisigrille, ByRef tabsel() As Boolean)
        ' Lines per page come from impressions/nbligne1 in the ini file, or 50 when the key is
        ' missing.
        mimpgrid.impression_grille_selection(Gridreb, "Statistiques d'actes", Now, tcecini, 0, tabsel)
    End Sub

    Public Function getListeActesTelemedecine() As List(Of String)
        Dim listeActes As New List(Of String)
        Dim sql As String = "select CODE from prestations where groupefonctgeneral='TELEMED'"
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
        While Not rs.EOF
            listeActes.Add(videsinull(rs.Fields("CODE")))
            rs.MoveNext()
        End While
        rs.Close()
        Return listeActes
    End Function

    Public Function possedeUnActeDeTelemedecine() As Boolean
        ' The telemedicine codes are loaded once and kept in listeActesTelemedecine. Later
        ' changes to the prestations table are not seen while that list is set.
        If listeActesTelemedecine Is Nothing Then
            listeActesTelemedecine = getListeActesTelemedecine()
        End If
        ' Same scan as getActesFacture, but automatic prestations are not checked.
        For i As Integer = 0 To 201
            If saisiefse(i).prestasaisie = "" Then Exit For
            For j As Integer = 0 To 201
                If facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed = "" Then Exit For
                If listeActesTelemedecine.Contains(facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Whether the sheet holds an act of a voluntary termination of pregnancy: the prestations of
    ''' the IVG general functional group, as the telemedicine acts are those of the TELEMED group.
    ''' </summary>
    Public Function possedeUnActeDeIVG() As Boolean
        Dim actesIVG As New List(Of String)
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select CODE from prestations where groupefonctgeneral='IVG'", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        While Not rs.EOF
            actesIVG.Add(videsinull(rs.Fields("CODE")))
            rs.MoveNext()
        End While
        rs.Close()
        For i As Integer = 0 To 201
            If saisiefse(i).prestasaisie = "" Then Exit For
            For j As Integer = 0 To 201
                If facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed = "" Then Exit For
                If actesIVG.Contains(facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Scans the DRE records linked to the FSE in rsfse and their stored SSV blocs. Returns
    ''' True as soon as a bloc starting with '001321' has '2' as the fourth character of its
    ''' item 4.
    ''' </summary>
    Public Function AUneDreAnnulee(ByRef rsfse As DAO.Recordset) As Boolean
        Dim retour As Boolean = False
        Dim rsdes As DAO.Recordset = bdd.OpenRecordset("select * from stockage_des where sdes_no_fse_associee=" & rsfse.Fields("SDES_CODE").Value)
        ' No linked DRE returns False.
        If rsdes.BOF And rsdes.EOF Then retour = False : GoTo suite
        While Not rsdes.EOF

            Dim rssfse As DAO.Recordset = bdd.OpenRecordset("select * from stockage_fse where sfse_code_stock=" & rsdes.Fields("SDES_CODE").Value)

            Dim SfseBloc As GroupeSV

            ' This Exit While leaves the outer loop, so a linked DRE with no stored bloc ends
            ' the whole search with False.
            If rssfse.BOF And rssfse.EOF Then Exit While
            While Not rssfse.EOF
                ' Blocs of six characters or fewer are ignored.
                If Len(rssfse.Fields("SFSE_SSVBLOC").Value) > 6 Then
                    If Mid(rssfse.Fields("SFSE_SSVBLOC").Value, 1, 6) = "001321" Then
                        SfseBloc = New GroupeSV With {
                            .Buffer = rssfse.Fields("sfse_ssvbloc").Value
                        }
                        If Mid(SfseBloc.Champ(4), 4, 1) = "2" Then Return True
                    End If

                    ' A '001410' bloc ends the scan of this DRE's blocs only; the search goes
                    ' on with the next DRE.
                    If Mid(rssfse.Fields("SFSE_SSVBLOC").Value, 1, 6) = "001410" Then
                        Exit While
                    End If
                End If

                rssfse.MoveNext()
            End While
            rssfse.Close()
            rssfse = Nothing


            rsdes.MoveNext()
        End While
suite:
        rsdes.Close()
        rsdes = Nothing

        Return retour
    End Function


    ''' <summary>
    ''' Permet de forcer la mise à jour de l&apos;interface de saisie de nomenclature
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub forcerMajSaisiePrestation()
        SP_Rs.Requery()
    End Sub


    Public Function SP_LostFocus_librairie(ByRef SP_Value As String, ByRef indicesaisie As Short) As Boolean
        ' Uses the module-level DecSP1 and NDecSP1.
        Return SP_LostFocus_lib(SP_Value, DecSP1, NDecSP1, indicesaisie)
    End Function

    ''' <summary>
    ''' Recherche d'un acte Nomenclature ou Ccam dans les fichiers (fonction récursive gérant des actes associés)
    ''' </summary>
    ''' <param name="pActe">Nom de l'acte à rechercher (SANS indication de quantité multiplicative; les quantités multiplicatives sont transmises via le paramètre suivant</param>
    ''' <param name="iQteMultiplicative">Quantité multiplicative de l'acte lorsqu'il n'est pas le premier de la ligne de saisie. Par défaut =1 (l'acte saisi apparait en 1ème position)</param>
    ''' <param name="iNbreAppelsRecurs">Profondeur de l'appel récursif: mettre 0 lors du premier appel</param>
    ''' <param name="pActeEquivR">Retourne le code de l'acte tel qu'il est stocké dans les tables d'aide à la saisie ( ex: <c>EG/2</c> retourne <c>EG02</c>)</param>
    ''' <param name="dPrixActeR">Retourne le montant associé à l'acte (montant pour la quantité multiplicative)</param>
    ''' <param name="pComplementPrestR">Retourne le libellé de l&apos;acte dans la table depuis laquelle il a été trouvé</param>
    ''' <param name="pQualifDepenseR">QD: qualification de dépense</param>
    ''' <returns>Valeur de la qualification de dépense, identique au paramètre de sortie <c>pQualifDepense</c></returns>
    ''' <remarks>
    ''' <example>
    ''' Dim pActe As String, iQteMultiplicative As Integer, iNbreAppelsRecurs As Integer,
    ''' pActeEquivR As String, dPrixActeR As Double, pComplementPrestR As String, pQualifDepenseR As String, qd As Short
    ''' pActe = "EG/2" : iQteMultiplicative = 2
    ''' qd = RechercheActeSimple(pActe, iQteMultiplicative, 0, pActeEquivR, dPrixActeR, pComplementPrestR, pQualifDepenseR)'
    ''' </example>
    ''' </remarks>
    Public Function RechercheActeSimple(ByRef pActe As String, ByRef iQteMultiplicative As Integer, ByRef iNbreAppelsRecurs As Short, ByRef pActeEquivR As String, ByRef dPrixActeR As Double, ByRef pComplementPrestR As String, ByRef pQualifDepenseR As String) As Short
        ' Searches the whole string, from position 0 to its length.
        Dim posdeb As Short = 0, posfin As Short = pActe.Length
        Return RechercheActe(posdeb, posfin, pActe, iQteMultiplicative, iNbreAppelsRecurs, pActeEquivR, dPrixActeR, pComplementPrestR, pQualifDepenseR, 0)
    End Function


    ''' <summary>
    ''' Vérification des prestations d&apos;un acte et sauvegarde dans la fse des prestations vérifiées
    ''' </summary>
    ''' <param name="posdeb">position début dans le pActe pour balayage</param>
    ''' <param name="posfin">position de fin d'analyse</param>
    ''' <param name="SubposDeb">position début dans le pActe pour balayage des actes associés</param>
    ''' <param name="SubposFin">position de fin d'analyse des actes associés</param>
    ''' <param name="pActes">Chaine contenant les actes saisis séparés par un point-virgule.</param>
    ''' <param name="iQteMultiplicative">Quantite facturée en prestation quand l'acte est saisi en subsqt position</param>
    ''' <param name="iNbreAppelsRecurs">Compteur d'appels récursifs</param>
    ''' <param name="indicesaisiepresta">l'indice de la prestation dans la saisiefse</param>
    ''' <remarks></remarks>
    Public Sub VerifSaisiePrestations(posdeb As Short, posfin As Short, SubposDeb As Short, SubposFin As Short, pActes As String, iQteMultiplicative As Integer, iNbreAppelsRecurs As Short, indicesaisiepresta As Short)
        SPrestLib.VerifSaisiePresta(posdeb, posfin, SubposDeb, SubposFin, pActes, iQteMultiplicative, iNbreAppelsRecurs, indicesaisiepresta)
    End Sub

    ''' <summary>
    ''' test si la date passé en paramètre est un jour férié ou un dimanche
    ''' </summary>
    ''' <param name="datefer">date au format 'jj/mm/aaaa'</param>
    ''' <returns>true si c'est une fête ou un dimanche</returns>
    ''' <remarks>Utilisée par exemple pour mettre un F devant le prix pendant la saisie des soins pour les jours fériés</remarks>
    Public Function isferie(ByRef datefer As String) As Short
        Return ssvfse.isferie(datefer)
    End Function


    ''' <summary>
    ''' Permet de recalculer les bases, taux et totaux de la fse en cours
    ''' </summary>
    ''' <param name="tpAmo"></param>
    ''' <param name="tpComp"></param>
    ''' <param name="regimeAt08"></param>
    ''' <remarks></remarks>
    Public Sub recalculMontantsFse(tpAmo As Boolean, tpComp As Boolean, regimeAt08 As Boolean)
        ' Bases and rates are recomputed before the totals that depend on them; calculTotalFse
        ' runs only the second step.
        calculbasetauxremb()
        calcultotfds(tpAmo, tpComp, regimeAt08)
    End Sub

    ''' <summary>
    ''' Permet de calculer les totaux de la fse en cours
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub calculTotalFse(tpAmo As Boolean, tpComp As Boolean, regimeAt08 As Boolean)
        calcultotfds(tpAmo, tpComp, regimeAt08)
    End Sub

    ''' <summary>
    ''' Permet de récupérer toutes les prestations facturées de la FSE associées à leur date de facturation
    ''' </summary>
    ''' <remarks></remarks>
    Public Function getActesFacture() As List(Of tPresta)
        Dim liste As New List(Of tPresta)

        ' The loop counters are the shared mbrouillon.indsto1 and indsto2, so this call also
        ' changes their values for mbrouillon.
        For mbrouillon.indsto1 = 0 To 201
            ' Scanning stops at the first line with no act text and, inside a line, at the
            ' first empty invoiced prestation.
            If saisiefse(mbrouillon.indsto1).prestasaisie = "" Then Exit For
            For mbrouillon.indsto2 = 0 To 201
                If facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).presta_Renamed = "" Then Exit For
                Dim presta As New tPresta
                presta.codePresta = facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).presta_Renamed
                presta.dateActe = saisiefse(mbrouillon.indsto1).datesaisie
                liste.Add(presta)
                ' Automatic prestations start at index 1. They take the date datep of their
                ' parent, not the date of the entry line.
                If facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).prestaauto IsNot Nothing Then
                    If UBound(facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).prestaauto) > 0 Then
                        For indsto3 As Short = 1 To UBound(facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).prestaauto)
                            Dim prestaAuto As New tPresta
                            prestaAuto.codePresta = getNomPrestaAuto(facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).prestaauto(indsto3).typepresta)
                            prestaAuto.dateActe = facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).datep
                            liste.Add(prestaAuto)
                        Next
                    End If
                End If
            Next
        Next
        Return liste
    End Function


    ''' <summary>
    ''' Permet de récupérer la base de remboursement totale de toutes les prestations facturées
    ''' </summary>
    ''' <remarks></remarks>
    Public Function getBaseRembTotale() As Double
        Dim retour As Double = 0

        ' Same scan and shared counters as getActesFacture.
        For mbrouillon.indsto1 = 0 To 201
            If saisiefse(mbrouillon.indsto1).prestasaisie = "" Then Exit For
            For mbrouillon.indsto2 = 0 To 201
                If facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).presta_Renamed = "" Then Exit For
                ' Only the main prestation amount goes through arrondi1; automatic prestation
                ' amounts are added as stored.
                retour += arrondi1(facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).baseremb)
                If facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).prestaauto IsNot Nothing Then
                    If UBound(facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).prestaauto) > 0 Then
                        For j As Short = 1 To UBound(facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).prestaauto)
                            retour += facfse.prest(saisiefse(mbrouillon.indsto1).prestfac(mbrouillon.indsto2)).prestaauto(j).baseremb
                        Next
                    End If
                End If
            Next
        Next
        Return retour
    End Function

    ''' <summary>
    ''' Permet de réinitialiser les montants liés à une complémentaire
    ''' </summary>
    ''' <param name="complementaireChoisie">True en présence d'une complémentaire. False sinon</param>
    ''' <remarks></remarks>
    Public Sub reinitialiserMontantscomp(complementaireChoisie As Boolean)
        reinitmontantscomp(complementaireChoisie)
    End Sub

    ''' <summary>
    ''' retourne true si la FSE enrichie est utilisée
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function utiliserFseEnrichie() As Boolean
        Return ssvfse.utiliserFseEnrichie()
    End Function


    ''' <summary>
    ''' Reads the recto page options from the wsrecto section of fisisoinini.
    ''' getOptionsImpressionActe does the same for wsverso, and both must stay in step with the
    ''' keys written by setOptionsImpression.
    ''' </summary>
    Public Function getOptionsImpressionAssure() As optionsImpression
        Dim OptionImp As New optionsImpression
        Dim chainec As String

        ' Only 1 means True. setOptionsImpression writes 2 for False, and any other value also
        ' reads as False.
        If GetPrivateProfileint(wsrecto, "orientation", 0, fisisoinini) = 1 Then
            OptionImp.orientation = True
        Else
            OptionImp.orientation = False
        End If

        ' GetPrivateProfileString fills the 255-space buffer with the value followed by a null
        ' character. Trim removes only spaces, so the character dropped next is that null. A
        ' key stored as '12' gives '12' plus null, then '12'.
        chainec = Space(255)
        GetPrivateProfileString(wsrecto, "margeh", "0 ", chainec, 250, fisisoinini)
        chainec = Trim(chainec) : chainec = Left(chainec, Len(chainec) - 1) 'on enlève le espace final
        ' An empty key such as 'margeh=' ends up as an empty string and is replaced by 0.
        If chainec = "" Then chainec = 0
        OptionImp.margeh = chainec

        chainec = Space(255)
        GetPrivateProfileString(wsrecto, "margeg", "0 ", chainec, 250, fisisoinini)
        chainec = Trim(chainec) : chainec = Left(chainec, Len(chainec) - 1) 'on enlève le espace final
        If chainec = "" Then chainec = 0
        OptionImp.margeg = chainec

        chainec = Space(255)
        GetPrivateProfileString(wsrecto, "police", "Courier New ", chainec, 250, fisisoinini)
        chainec = Trim(chainec) : chainec = Left(chainec, Len(chainec) - 1) 'on enlève le espace final
        OptionImp.police = chainec

        chainec = Space(255)
        GetPrivateProfileString(wsrecto, "taille", "9 ", chainec, 250, fisisoinini)
        chainec = Trim(chainec) : chainec = Left(chainec, Len(chainec) - 1) 'on enlève le espace final
        ' Val gives 0 for text that does not start with a number.
        OptionImp.taille = Val(chainec)

        Return OptionImp

    End Function

    ''' <summary>
    ''' Retourne le type d'impression pour le verso
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getOptionsImpressionActe() As optionsImpression
        Dim OptionImp As New optionsImpression
        Dim chainec As String

        ' Same parsing as the recto options, applied to the wsverso section.
        If GetPrivateProfileint(wsverso, "orientation", 0, fisisoinini) = 1 Then
            OptionImp.orientation = True
        Else
            OptionImp.orientation = False
        End If

        chainec = Space(255)
        GetPrivateProfileString(wsverso, "margeh", "0 ", chainec, 250, fisisoinini)
        chainec = Trim(chainec) : chainec = Left(chainec, Len(chainec) - 1) 'on enlève le espace final
        If chainec = "" Then chainec = 0
        OptionImp.margeh = chainec

        chainec = Space(255)
        GetPrivateProfileString(wsverso, "margeg", "0 ", chainec, 250, fisisoinini)
        chainec = Trim(chainec) : chainec = Left(chainec, Len(chainec) - 1) 'on enlève le espace final
        If chainec = "" Then chainec = 0
        OptionImp.margeg = chainec

        chainec = Space(255)
        GetPrivateProfileString(wsverso, "police", "Courier New ", chainec, 250, fisisoinini)
        chainec = Trim(chainec) : chainec = Left(chainec, Len(chainec) - 1) 'on enlève le espace final
        OptionImp.police = chainec

        chainec = Space(255)
        GetPrivateProfileString(wsverso, "taille", "9 ", chainec, 250, fisisoinini)
        chainec = Trim(chainec) : chainec = Left(chainec, Len(chainec) - 1) 'on enlève le espace final
        OptionImp.taille = Val(chainec)

        Return OptionImp

    End Function

    ''' <summary>
    ''' Permet de savoir si le message de confirmation pour les pages suivantes de la facture est demandé. Par défaut, retourne True.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getOptionsImpressionMessageDeConfirmation() As Boolean
        Dim chainec As String
        chainec = Space(255)
        ' Only the first character is tested, so the null written by the API does not matter
        ' here. A missing key reads as the default '1 ' and returns True.
        GetPrivateProfileString(wsverso, "msgpage", "1 ", chainec, 250, fisisoinini)
        chainec = Trim(chainec)
        If Left(chainec, 1) = "1" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Permet de spécifier la façon dont doit se passer l'impression des éléments de la FSE
    ''' </summary>
    ''' <param name="optionsAssure"></param>
    ''' <param name="optionsActes"></param>
    ''' <param name="messageDeConfirmationPageSuivante">Message de confirmation ou pas avant la page suivante</param>
    ''' <remarks></remarks>
    Public Sub setOptionsImpression(optionsAssure As optionsImpression, optionsActes As optionsImpression, messageDeConfirmationPageSuivante As Boolean)
        Dim chainec As String
        Dim lu As Object

        If optionsAssure.orientation = True Then
            chainec = "1"
        Else
            chainec = "2"
        End If
        lu = WritePrivateProfileString(wsrecto, "orientation", chainec, fisisoinini)

        ' A margin is written only when numeric, and only its first four characters: '12.75'
        ' is stored as '12.7'. A non-numeric margin leaves the stored value as it was.
        If IsNumeric(optionsAssure.margeh) Then
            chainec = Left(optionsAssure.margeh, 4)
            lu = WritePrivateProfileString(wsrecto, "margeh", chainec, fisisoinini)
        End If

        If IsNumeric(optionsAssure.margeg) Then
            chainec = Left(optionsAssure.margeg, 4)
            lu = WritePrivateProfileString(wsrecto, "margeg", chainec, fisisoinini)
        End If

        ' An empty font name, or a size of 0, also leaves the stored value unchanged.
        If optionsAssure.police <> "" Then
            lu = WritePrivateProfileString(wsrecto, "police", optionsAssure.police, fisisoinini)
        End If

        If optionsAssure.taille <> 0 Then
            chainec = optionsAssure.taille
            lu = WritePrivateProfileString(wsrecto, "taille", chainec, fisisoinini)
        End If

        If optionsActes.orientation = True Then
            chainec = "1"
        Else
            chainec = "2"
        End If
        lu = WritePrivateProfileString(wsverso, "orientation", chainec, fisisoinini)

        If IsNumeric(optionsActes.margeh) Then
            chainec = Left(optionsActes.margeh, 4)
            lu = WritePrivateProfileString(wsverso, "margeh", chainec, fisisoinini)
        End If

        If IsNumeric(optionsActes.margeg) Then
            chainec = Left(optionsActes.margeg, 4)
            lu = WritePrivateProfileString(wsverso, "margeg", chainec, fisisoinini)
        End If

        If optionsActes.police <> "" Then
            lu = WritePrivateProfileString(wsverso, "police", optionsActes.police, fisisoinini)
        End If

        If optionsActes.taille <> 0 Then
            chainec = optionsActes.taille
            lu = WritePrivateProfileString(wsverso, "taille", chainec, fisisoinini)
        End If

        If messageDeConfirmationPageSuivante Then
            chainec = "1"
        Else
            chainec = "0"
        End If
        lu = WritePrivateProfileString(wsverso, "msgpage", chainec, fisisoinini)
    End Sub

    ''' <summary>
    ''' Remet la fds à initialiser
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub initialisationNouvelleFeuilleDeSoins()
        initnoufds()
    End Sub

    ''' <summary>
    ''' Remet aux parametres par defaut la fds
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub initialisationParametresFeuilleDeSoins()
        initparfds()
    End Sub

    Public Sub ajoutenuitferie(indice1 As Object, indice2 As Object)
        donfds.ajoutenuitferie(indice1, indice2)
    End Sub

    ''' <summary>
    ''' Permet d&apos;appeler la mise en forme de l&apos;ensemble de la feuille de soins en cours
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function mise_en_forme_fse() As Short
        Return ssvfse.mise_en_forme_fse()
    End Function

    ''' <summary>
    ''' Recopie une prestation vers la première ligne libre
    ''' </summary>
    ''' <param name="lignePrestation">Ligne corresondant à la prestation à recopier</param>
    ''' <param name="premiereLigne">Première ligne affichée du bloc de soins</param>
    ''' <param name="maxLigneAffichee">Nombre de lignes affichées sur la page des soins</param>
    ''' <param name="ligneModifiee">Numéro de ligne modifiée si elle est affichée, -1 sinon</param>
    ''' <param name="changertarif">True si pendant cette recopie, le tarif change</param>
    ''' <param name="dateCalendar">Date de la nouvelle prestation à ajouter</param>
    ''' <param name="G_CalendarSupDimJF">True si un dimanche ou jour férié est facturé avec une majoration</param>
    ''' <param name="G_CalendarSupDimLeSamAM">True si le samedi est compté comme un dimanche (Jour férié)</param>
    ''' <param name="erreurRecopie">True si une erreur de recopie est survenue</param>
    ''' <remarks></remarks>
    Public Sub recopierPrestation(lignePrestation As Short, premiereLigne As Short, maxLigneAffichee As Short, ByRef ligneModifiee As Integer, ByRef changertarif As Boolean, dateCalendar As Date, G_CalendarSupDimJF As Boolean, G_CalendarSupDimLeSamAM As Boolean, ByRef erreurRecopie As Boolean)
        erreurRecopie = False
        ligneModifiee = -1
        For i As Integer = 0 To 201
            If saisiefse(i).prestasaisie = "" And i <> 0 Then
                saisiefse(i).prestasaisie = saisiefse(lignePrestation).prestasaisie
                saisiefse(i).datesaisie = VB6.Format(dateCalendar, "dd/mm/yyyy")
                saisiefse(i).lieuexec = saisiefse(lignePrestation).lieuexec

                If i >= premiereLigne And i <= premiereLigne + maxLigneAffichee - 1 Then
                    ligneModifiee = i
                    'on affiche donc lancement dans le vide avec doevents
                    For tdo As Short = 1 To 2
                        Application.DoEvents()
                    Next
                    ' On failure the target line keeps the act text, date and place set above,
                    ' and the search stops.
                    If Not recopieprestation140(lignePrestation, i, changertarif) Then
                        erreurRecopie = True
                        i = 201
                        Exit Sub
                    End If
                    recopieentente(i, lignePrestation)
                    ' A visible line takes the ALD value of the source line, while a hidden
                    ' line takes facfse.ident.aldfse.
                    saisiefse(i).ald = saisiefse(lignePrestation).ald
                    ' Justifications are copied only while fsevalid is not 'O'.
                    If facfse.ident.fsevalid <> "O" Then
                        recopiejustif(i, lignePrestation)
                    End If
                    ' The night/holiday entry is added on a Sunday or public holiday when
                    ' G_CalendarSupDimJF is set. It is added on a Saturday when
                    ' G_CalendarSupDimLeSamAM is set.
                    If G_CalendarSupDimJF Then
                        If (isferie(saisiefse(i).datesaisie) Or Weekday(CDate(saisiefse(i).datesaisie)) = vbSunday) Then
                            ajoutenuitferie(i, lignePrestation)
                        End If
                    End If
                    If G_CalendarSupDimLeSamAM Then
                        If Weekday(CDate(saisiefse(i).datesaisie)) = vbSaturday Then
                            ajoutenuitferie(i, lignePrestation)
                        End If
                    End If
                Else
                    If Not recopieprestation140(lignePrestation, i, changertarif) Then
                        erreurRecopie = True
                        i = 201
                        Exit Sub
                    End If
                    recopieentente(i, lignePrestation)
                    saisiefse(i).ald = facfse.ident.aldfse
                    If facfse.ident.fsevalid <> "O" Then
                        recopiejustif(i, lignePrestation)
                    End If
                    If G_CalendarSupDimJF Then
                        If (isferie(saisiefse(i).datesaisie) Or Weekday(CDate(saisiefse(i).datesaisie)) = vbSunday) Then
                            ajoutenuitferie(i, lignePrestation)
                        End If
                    End If
                    If G_CalendarSupDimLeSamAM Then
                        If Weekday(CDate(saisiefse(i).datesaisie)) = vbSaturday Then
                            ajoutenuitferie(i, lignePrestation)
                        End If
                    End If
                End If
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Permet de recopier les détails de la prestation précédente
    ''' </summary>
    ''' <param name="indexPrestation">Index de la ligne à compléter</param>
    ''' <remarks></remarks>
    Public Sub recopierDetailsPrestation(indexPrestation As Short)
        ' Copies from the line just above, so indexPrestation must be at least 1.
        recopieentente(indexPrestation, indexPrestation - 1)
        ' Here justifications are copied only when fsevalid is exactly 'N'.
        If facfse.ident.fsevalid = "N" Then
            recopiejustif(indexPrestation, indexPrestation - 1)
        End If

        ' The Sunday/holiday entry is added only when general/ajouteferie is 1 in the ini
        ' file.
        If GetPrivateProfileint("general", "ajouteferie", 0, tcecini) = 1 Then
            If (isferie(saisiefse(indexPrestation).datesaisie) _
                     Or Weekday(CDate(saisiefse(indexPrestation).datesaisie)) = vbSunday) Then  'dimanche
                ajoutenuitferie(indexPrestation, indexPrestation - 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Affiche ou efface un tarif prestation de nuit ferié et dimanche
    ''' </summary>
    ''' <param name="indlig">indice de l'acte dans la ligne</param>
    ''' <remarks></remarks>
    Public Sub chg_det_fds(indlig As Integer)
        chgdetfds(indlig)
    End Sub

    ''' <summary>
    ''' Permet de charger les organismes destinataires
    ''' </summary>
    ''' <param name="enSmg"></param>
    ''' <remarks></remarks>
    Public Sub charge_orgadest(enSmg As Boolean)
        chorgadest(enSmg)
    End Sub

    ''' <summary>
    ''' Retourne la liste des caisses de régimes associées à un régime d'organisme de base
    ''' </summary>
    ''' <param name="num_regime"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getCaissesDeRegime(num_regime As Integer) As List(Of String)
        sqlstr = "select * from orgadest where regime=" & Str(num_regime)
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Dim liste As New List(Of String)
        ' One entry per orgadest row, so a caisse with several centres appears several times.
        ' Format '000' pads 1 to '001'.
        While Not (rs.EOF Or rs.BOF)
            liste.Add(VB6.Format(rs.Fields("caisse").Value, "000"))
            rs.MoveNext()
        End While
        rs.Close() : rs = Nothing

        Return liste
    End Function

    ''' <summary>
    ''' Retourne la liste des centres associés à un régime et une caisse
    ''' </summary>
    ''' <param name="num_regime"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getCentresDeRegimeEtCaisse(num_regime As Integer, num_caisse As Integer) As List(Of String)
        sqlstr = "select * from orgadest where regime=" & Str(num_regime) & " and caisse=" & Str(num_caisse)
        Dim rs As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        Dim liste As New List(Of String)
        While Not (rs.EOF Or rs.BOF)
            ' Returns centreinfo, the FSE destination code loaded from the seventh field of
            ' the orgadest file, not the centre column.
            liste.Add(VB6.Format(rs.Fields("centreinfo").Value, "000"))
            rs.MoveNext()
        End While
        rs.Close() : rs = Nothing

        Return liste

    End Function


    ''' <summary>
    ''' Permet d&apos;initialiser la structure de sauvegarde dans les services S.T.S .
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub initSTSfse()
        initSTSfds()
    End Sub

    ''' <summary>
    ''' arrondi au centime
    ''' </summary>
    ''' <param name="montantentree">montant non arrondi</param>
    ''' <returns>montant arrondi au centime</returns>
    ''' <remarks></remarks>
    Public Function arrondi1_lib(montantentree As Object) As Double
        Return arrondi1(montantentree)
    End Function

    ''' <summary>
    ''' retourne true s&apos;il y a un changement de tarif (nuit ou weekend) entre les dates passés en arg
    ''' en metant les argument à jour
    ''' </summary>
    ''' <param name="datemintarif">date min</param>
    ''' <param name="datemaxtarif"> date max </param>
    ''' <returns>true si changement (nuit ou week end)</returns>
    ''' <remarks></remarks>
    Public Function gererChangementTarif(datemintarif As Date, datemaxtarif As Date, premiereLigne As Short) As Boolean
        ' Val drops leading zeros from the specialty, so '01' becomes the string '1'.
        Dim reps As String = Val(situcps(situec).Fields(13))
        Return gererchangementdetarif(datemintarif, datemaxtarif, premiereLigne, reps)
    End Function

    ''' <summary>
    '''   recopie la première prestation sur les x lignes suivantes
    ''' </summary>
    ''' <param name="x">nombre de jours à recopier</param>
    ''' <param name="premiereLigne">première ligne affichée</param>
    ''' <param name="maxLigneAffichee">nombre de lignes maximum affichée</param>
    ''' <param name="changerTarif">retourne True s&apos;il y a un changement de tarif suivant la date</param>
    ''' <remarks>Utilisée par exemple pour recopier les mêmes actes sur tous les jours du séjour hospitalier</remarks>
    Public Sub recopierXFoisPrestation(x As Integer, premiereLigne As Short, maxLigneAffichee As Short, ByRef changerTarif As Boolean)
        datemintarif = saisiefse(0).datesaisie '  pour ne pas avoir d'erreur si jamais pas change date
        datemaxtarif = saisiefse(0).datesaisie
        Dim datetravail As Date
        Dim xx As Short 'compteur
        Dim datan As Date = DateAdd(DateInterval.Day, x, CDate(saisiefse(0).datesaisie))
        dateminmax(datan, datemintarif, datemaxtarif)  '  pour avoir les dates min et max avec bollets patients
        ' changerTarif is computed once for the whole span, before any copy, and then passed
        ' to every recopieprestation140 call.
        changerTarif = gererChangementTarif(datemintarif, datemaxtarif, premiereLigne)
        'ici, on a les dates max et minx des dates saisie sans les bollets patients : utile pour passage au tarif NUIT
        For xx = 1 To CShort(x)
            datetravail = DateAdd(DateInterval.Day, xx, CDate(saisiefse(0).datesaisie))
            For i As Integer = 0 To 201
                If saisiefse(i).prestasaisie = "" And i <> 0 Then
                    saisiefse(i).prestasaisie = saisiefse(premiereLigne).prestasaisie
                    saisiefse(i).datesaisie = datetravail

                    If i >= premiereLigne And i <= premiereLigne + maxLigneAffichee - 1 Then
                        'on affiche donc lancement dans le vide avec doevents
                        For tdo As Short = 1 To 2
                            Application.DoEvents()
                        Next
                        If Not recopieprestation140(premiereLigne, i, changerTarif) Then
                            ' Setting xx to 99 after a failed copy ends the day loop whenever
                            ' x is 99 or less.
                            xx = 99
                            Exit For
                        End If
                        recopieentente(i, premiereLigne)
                        saisiefse(i).ald = facfse.ident.aldfse
                        If facfse.ident.fsevalid <> "O" Then
                            recopiejustif(i, premiereLigne)
                        End If
                        If isferie(saisiefse(i).datesaisie) Or Weekday(CDate(saisiefse(i).datesaisie)) = vbSunday Then  'dimanche
                        End If
                    Else
                        If Not recopieprestation140(premiereLigne, i, changerTarif) Then
                            xx = 99
                            Exit For
                        End If
                        recopieentente(i, premiereLigne)
                        saisiefse(i).ald = facfse.ident.aldfse
                        If facfse.ident.fsevalid <> "O" Then
                            recopiejustif(i, premiereLigne)
                        End If
                        If isferie(saisiefse(i).datesaisie) Or Weekday(CDate(saisiefse(i).datesaisie)) = vbSunday Then  'dimanche
                        End If
                    End If
                    Exit For
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Retourne le nombre de prestations facturées
    ''' </summary>
    ''' <param name="ligne"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getNbPrestationsLigne(ligne As Short) As Integer
        ' Counts facfse.prest from index 1 up to the first empty code, using the shared
        ' mbrouillon.indsto1. With entries 1 to 3 filled and 4 empty the result is 3; with all
        ' 201 filled the loop ends at 202 and gives 201.
        For mbrouillon.indsto1 = 1 To 201
            If facfse.prest(mbrouillon.indsto1).presta_Renamed = "" Then
                Exit For
            End If
        Next mbrouillon.indsto1
        Return mbrouillon.indsto1 - 1
    End Function


    Public Sub setTransCAMDefaultFont(ByRef f As Drawing.Font)
        default_font = f
    End Sub

    Public Sub setTransCAMDefaultPageSettings(ByRef settings As Printing.PageSettings)
        default_page_settings = settings
    End Sub

    ''' <summary>
    ''' fonction de chargement du fichier des organismes destinataires des factures
    ''' </summary>
    ''' <param name="wfichier">nom du fichier à importer</param>
    ''' <remarks>le fichier a des données avec séparateur point virgules et guillemets autour des champs</remarks>
    Public Sub chargerFichierOrgadest(wfichier As String)
        ' Replaces the whole orgadest table with the rows of a semicolon-separated file. The
        ' table is emptied before any line is read, so stopping part way leaves it partly
        ' loaded; the warning below tells the user to reimport.
        Dim Chainec As String = ""
        Dim wrupt As Integer, posdeb As Integer
        Dim numregime As Integer, numcentre As Integer
        Dim numcentrec As String = ""
        Dim libellec As String = ""
        Dim numdestinataire As Integer, numdestinatairecr As Integer
        Dim libelleregimec As String = ""
        Dim adresse1c As String = "", adresse2c As String = "", villec As String = "", codpostc As String = "", cedexc As String = "", telephonec As String = "", faxc As String = ""
        Dim SQLstr As String
        Dim admission As Boolean
        Dim versionlibellec As String = ""
        Dim nbimport As Integer = 0

        ' File number 1 is fixed, so no other file may be open under number 1 during the
        ' import. The file is opened before the table is emptied, so a file that cannot be
        ' opened stops here with the table intact.
        FileOpen(1, wfichier, OpenMode.Input)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from orgadest", DAO.RecordsetTypeEnum.dbOpenDynaset)

        'on delete la table avant import
        If rs.EOF And rs.BOF Then
        Else
            rs.MoveFirst()
            ' The cursor has no current row after Delete, so MoveFirst is repeated after each
            ' delete until the recordset is empty.
            Do While Not rs.EOF
                rs.Delete()
                rs.MoveFirst()
            Loop
        End If
        rs.Close()
        rs = Nothing

        ' Once a header containing the quoted column name "régime" is seen, the new layout is
        ' used for every following line. That layout adds the régime label and the address
        ' fields.
        Dim nouvformatimport As Boolean
        Do
            admission = True
            Chainec = LineInput(1)
            If Len(Chainec) > 0 Then
                ' A line that starts with a quote followed by 'cod' is the header and is never
                ' inserted.
                If Left(Chainec, 4) = Chr(34) + "cod" Then 'début de la première colonne du fichier
                    admission = False

                    If InStr(1, Chainec, Chr(34) & "régime" & Chr(34), CompareMethod.Binary) > 0 Then
                        'cela signifie que c'est le nouveau modèle de table qui va être chargé
                        nouvformatimport = True
                    End If
                Else '-------------- ce n'est pas la ligne des titres

                    wrupt = 0
                    posdeb = 1

                    'premier champ : code régime
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt > 0 Then
                        If IsNumeric(enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))) Then
                            numregime = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        Else
                            admission = False
                        End If
                        posdeb = wrupt + 1
                    End If

                    'second champ : code caisse
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt > 0 Then
                        If IsNumeric(enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))) Then
                            numcentre = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        Else
                            If UCase(libellec) <> "VERSION DE LA TABLE" Then admission = False
                        End If
                        posdeb = wrupt + 1
                    End If

                    'troisième champ : code centre
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt > 0 Then
                        numcentrec = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        posdeb = wrupt + 1
                    End If

                    'Quatrième champ : libellé centre
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt > 0 Then
                        libellec = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        posdeb = wrupt + 1
                    End If

                    If nouvformatimport Then
                        'cinquième champ : libellé régime
                        wrupt = InStr(posdeb, Chainec, ";")
                        If wrupt > 0 Then
                            libelleregimec = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                            posdeb = wrupt + 1
                        End If
                    Else
                        libelleregimec = ""
                    End If


                    ' sixième champ : code destinataire facture 
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt > 0 Then
                        If IsNumeric(enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))) Then
                            numdestinataire = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        Else
                            If UCase(libellec) <> "VERSION DE LA TABLE" Then admission = False
                        End If
                        posdeb = wrupt + 1
                    End If

                    ' septième champ : code destinataire fse 
                    wrupt = InStr(posdeb, Chainec, ";")
                    ' The last field may have no trailing ';', so the end of the line is used
                    ' in its place.
                    If wrupt = 0 Then
                        wrupt = Len(Chainec) + 1
                    End If
                    If wrupt > 0 Then
                        If IsNumeric(enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))) Then
                            numdestinatairecr = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        Else
                            If UCase(libellec) <> "VERSION DE LA TABLE" Then admission = False
                        End If
                        posdeb = wrupt + 1
                    End If

                    If nouvformatimport Then

                        ' ---------------------ADRESSE
                        'huitième champ : adresse 1   
                        wrupt = InStr(posdeb, Chainec, ";")
                        If wrupt > 0 Then
                            adresse1c = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                            posdeb = wrupt + 1
                        End If

                        'neuvième champ : adresse 2
                        wrupt = InStr(posdeb, Chainec, ";")
                        If wrupt > 0 Then
                            adresse2c = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                            posdeb = wrupt + 1
                        End If

                        'dixième champ : ville
                        wrupt = InStr(posdeb, Chainec, ";")
                        If wrupt > 0 Then
                            villec = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                            posdeb = wrupt + 1
                        End If

                        'onzième champ : code postal
                        wrupt = InStr(posdeb, Chainec, ";")
                        If wrupt > 0 Then
                            codpostc = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                            posdeb = wrupt + 1
                        End If

                        'douzième champ : cedex
                        wrupt = InStr(posdeb, Chainec, ";")
                        If wrupt > 0 Then
                            cedexc = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                            posdeb = wrupt + 1
                        End If

                        'treizième champ : telephone
                        wrupt = InStr(posdeb, Chainec, ";")
                        If wrupt > 0 Then
                            telephonec = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                            posdeb = wrupt + 1
                        End If

                        'quatorzième champ : fax
                        wrupt = InStr(posdeb, Chainec, ";")
                        ' Last field of the new layout: the end of the line is used when no
                        ' ';' follows.
                        If wrupt = 0 Then
                            wrupt = Len(Chainec) + 1
                        End If
                        If wrupt > 0 Then
                            faxc = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                            posdeb = wrupt + 1
                        End If
                    End If
                End If
            Else 'longueur de la chaine nulle : ligne vide du fichier
                admission = False
            End If
            If admission Then

                ' The version row has no centre code. It is stored with centre '0' so the
                ' lookup below has a value to match.
                If UCase(libellec) = "VERSION DE LA TABLE" And numcentrec = "" Then
                    numcentrec = "0"
                End If

                If numregime = "3" And numcentrec = "2100" Then numregime = "03"

                ' The table was emptied above, so a row found here comes from an earlier line
                ' of the same file. That row is kept and this line is skipped, so the first
                ' occurrence wins.
                SQLstr = "select * from orgadest where regime=" & CStr(numregime) _
                    & " and caisse=" & CStr(numcentre) & " and centre=" & "'" & Replace(numcentrec, "'", "''") & "'"
                rs = bdd.OpenRecordset(SQLstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs.EOF And rs.BOF Then

                    'on insere l'enregistrement du rs dans la table
                    rs.AddNew()

                    rs.Fields("regime").Value = numregime
                    rs.Fields("caisse").Value = numcentre
                    rs.Fields("centre").Value = numcentrec

                    rs.Fields("libelle").Value = libellec
                    rs.Fields("destinataire").Value = numdestinataire
                    rs.Fields("centreinfo").Value = numdestinatairecr
                    ' libelleregime keeps at most 70 characters.
                    If Len(libelleregimec) < 71 Then
                        rs.Fields("libelleregime").Value = libelleregimec
                    Else
                        rs.Fields("libelleregime").Value = Left(libelleregimec, 70)
                    End If

                    rs.Fields("adresse1").Value = adresse1c
                    rs.Fields("adresse2").Value = adresse2c
                    rs.Fields("ville").Value = villec
                    rs.Fields("codpost").Value = codpostc
                    rs.Fields("cedex").Value = cedexc
                    rs.Fields("telephone").Value = telephonec
                    rs.Fields("fax").Value = faxc

                    rs.Update()
                    nbimport = nbimport + 1
                End If

                rs.Close()
                rs = Nothing
            Else

                ' The version row and the header are skipped without a message. Any other
                ' rejected line asks the user, and Cancel stops the import with the table only
                ' partly reloaded.
                If Not ((UCase(libellec) = "VERSION DE LA TABLE") Or (Mid(Chainec, 2, 11) = "code régime")) Then
                    If MsgBox("Pas d'importation de la ligne : " + Chainec, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        MsgBox("ATTENTION" & vbCrLf & "La table n'a pas été rechargée" & vbCrLf & "Vous devez faire une réimportation de la table avant toute autre action")
                        Exit Do
                    End If
                End If
            End If
            ' The version text is built with Str, which puts a space before non-negative
            ' numbers. Régime 3, caisse 12 and centre '0' give ' 3. 12.0'.
            If UCase(libellec) = "VERSION DE LA TABLE" Then
                If numregime < 0 Then numregime = -numregime 'on enlève le code création pour dissocier les tables créées par les autres éditeurs
                versionlibellec = Str(numregime) & "." & Str(numcentre) & "." & numcentrec
            End If
        Loop While EOF(1) = False
        FileClose(1)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' The load is reported as successful only when more than 100 rows were inserted. A
        ' smaller count shows the failure message even though those rows were stored.
        If nbimport > 100 Then
            MsgBox(" La table a été rechargée avec succès " & vbLf & vbCr & "Version : " _
                   + versionlibellec)
        Else
            MsgBox("ATTENTION" & vbLf & vbCr & " La table n'a pas été rechargée " & vbLf & vbCr _
                    & "Vérifiez le fichier")
        End If

    End Sub

    ''' <summary>
    ''' Permet de charger un fichier de correspondances entre les numéros de caisses et les différentes mutuelles
    ''' </summary>
    ''' <param name="wfichier">Nom du fichier de correspondances</param>
    ''' <remarks></remarks>
    Public Sub chargerFichierCorrespondances(wfichier As String)
        ' Replaces the mutcorresp table from a semicolon-separated file and records a part of
        ' the file path as the VER_CORRESPONDANCE parameter.
        Dim Chainec As String = ""
        Dim wrupt As Integer, posdeb As Integer
        Dim mutuellecc = "", regcaicen As String = "", noamcc As String = "", libellec As String = ""
        Dim admission As Boolean

        ' Every error below is ignored and execution resumes at the next statement, including
        ' a failure to open the file.
        On Error Resume Next
        FileOpen(1, wfichier, OpenMode.Input)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim SQLstr As String
        Dim nbimport As Integer = 0
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from mutcorresp", DAO.RecordsetTypeEnum.dbOpenDynaset)

        'on delete la table avant import
        If rs.EOF And rs.BOF Then
        Else
            rs.MoveFirst()
            Do While Not rs.EOF
                rs.Delete()
                rs.MoveFirst()
            Loop
        End If

        Do
            admission = True
            Chainec = LineInput(1)
            If Len(Chainec) > 0 Then
                If Left(Chainec, 4) = Chr(34) + "cod" Then 'début de la première colonne du fichier
                    admission = False
                Else
                    wrupt = 0
                    posdeb = 1
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt > 0 Then
                        mutuellecc = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        posdeb = wrupt + 1
                    Else
                        ' Each of the first three fields must end with ';', or the line is not
                        ' imported.
                        admission = False
                    End If
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt > 0 Then
                        ' The régime-caisse-centre key goes through padazerogauche with length
                        ' 9 before being stored and matched.
                        regcaicen = padazerogauche(enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb)), 9)
                        posdeb = wrupt + 1
                    Else
                        admission = False
                    End If
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt > 0 Then
                        noamcc = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        posdeb = wrupt + 1
                    Else
                        admission = False
                    End If
                    wrupt = InStr(posdeb, Chainec, ";")
                    If wrupt = 0 Then
                        ' The label is the last field and may end at the end of the line
                        ' instead of at a ';'.
                        wrupt = Len(Chainec) + 1
                    End If
                    If wrupt > 0 Then
                        libellec = enlevequotes(Mid(Chainec, posdeb, wrupt - posdeb))
                        posdeb = wrupt + 1
                    End If
                End If
            Else
                admission = False
            End If
            If admission Then
                ' The table was emptied above, so a match here can only be an earlier line of
                ' the same file. That row is updated, so for a repeated mutuelle and key the
                ' last line wins.
                SQLstr = "select * from mutcorresp where mutnum='" & Replace(mutuellecc, "'", "''") & "' and regcaicen='" & Replace(regcaicen, "'", "''") & "'"
                rs = bdd.OpenRecordset(SQLstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs.EOF And rs.BOF Then
                    rs.AddNew()
                    rs.Fields("mutnum").Value = mutuellecc
                    rs.Fields("regcaicen").Value = regcaicen
                    rs.Fields("noamc").Value = noamcc
                    rs.Fields("libelle").Value = Trim(libellec)
                Else
                    rs.Edit()
                    rs.Fields("noamc").Value = noamcc
                    rs.Fields("libelle").Value = Trim(libellec)
                End If
                rs.Update()
                nbimport += 1
            End If
        Loop While EOF(1) = False

        FileClose(1)

        Dim rdp As String = ""
        Dim ssext As String = ""
        Dim extbase As String = ""

        ' ssext comes from DecomposerChemin applied to the file path, and becomes the stored
        ' version.
        DecomposerChemin(wfichier, rdp, ssext, extbase)
        EcrireParametre(bdd, "VER_CORRESPONDANCE", ssext)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' More than 3 processed lines, inserted or updated, count as a successful load.
        If nbimport > 3 Then
            MsgBox(" La table a été rechargée avec succès ")
        Else
            MsgBox("ATTENTION" & vbLf & vbCr & " La table n'a pas été rechargée " & vbLf & vbCr _
                    & "Vérifiez le fichier")
        End If
    End Sub

    ''' <summary>
    ''' Permet de charger le fichier des centres de service du GIE (régime, caisse, centre, libellé)
    ''' </summary>
    ''' <param name="wfichier">nom du fichier à importer</param>
    ''' <remarks>séparateur point virgule, guillemets autour des champs, une ligne de titres</remarks>
    Public Sub chargerFichierCentresService(wfichier As String)
        ' Replaces the whole centreservice table; the fields of a line fill its columns in order.
        Dim rs As DAO.Recordset = bdd.OpenRecordset("select * from centreservice", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do Until rs.EOF
            rs.Delete()
            rs.MoveNext()
        Loop
        For Each ligne As String In IO.File.ReadAllLines(wfichier, System.Text.Encoding.Default)
            ' The titles' line starts with a quoted "cod…", as the GIE's other tables.
            If ligne <> "" And Left(ligne, 4) <> Chr(34) & "cod" Then
                Dim champs() As String = Split(ligne, ";")
                rs.AddNew()
                For i As Integer = 0 To Math.Min(champs.Length, rs.Fields.Count) - 1
                    rs.Fields(i).Value = enlevequotes(champs(i))
                Next
                rs.Update()
            End If
        Next
        rs.Close()
        MsgBox(" La table a été rechargée avec succès ")
    End Sub

    ''' <summary>
    ''' Permet de définir un remplacement régulier via un appel à l'assistant de définition des remplacements réguliers
    ''' </summary>
    ''' <param name="identRemplace">Idententifiant du praticien remplacé</param>
    ''' <param name="identRemplacant">Idententifiant du praticien remplaçant</param>
    ''' <remarks></remarks>
    Public Sub definirUnRemplacementRegulier(identRemplace As String, identRemplacant As String)
        Dim Sqlstr As String
        ' The replacing identifier needs at least 10 characters. It is matched on its first 11
        ' or first 12 characters, and its second-to-last character is the situation number.
        ' That character is inserted unquoted, so it must be a digit.
        If identRemplacant.Length < 10 Or identRemplace.Length = 0 Then Exit Sub
        Sqlstr = "Select * from remplacant where identremplace='" & Replace(identRemplace, "'", "''") & "' and situationremplace=" & Trim(Str(situec)) _
                        & " and (identremplacant='" & Replace(Mid(identRemplacant, 1, 11), "'", "''") + "' or identremplacant='" + Replace(Mid(identRemplacant, 1, 12), "'", "''") _
                         & "') and situationremplacant=" & Mid(identRemplacant, Len(identRemplacant) - 1, 1) & " order by identremplace"

        Dim rs As DAO.Recordset
        Dim remp As New definitionremplacementregulier()
        remp.Show()

        remp.Hide()
        remp.rcritremp = ""
        'recherche s'il y a dans la table des remplacements, la période par défaut donnée
        rs = bdd.OpenRecordset(Sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' With no stored row the dialog is never shown, so only an existing row can be edited.
        If rs.EOF And rs.BOF Then
            'rien de défini pour le moment
        Else
            Try
                remp.rcritremp = videsinull(rs.Fields("datesremplacement"))
            Catch e As Exception
            End Try
            rs.Close() : rs = Nothing
            remp.affiche()
            remp.ShowDialog()
            ' Cancel leaves the stored period as it was. Otherwise the row is reread and its
            ' datesremplacement replaced.
            If remp.DialogResult <> DialogResult.Cancel Then
                Sqlstr = "select * from remplacant where identremplace='" & Replace(identRemplace, "'", "''") & "' and situationremplace=" & Trim(Str(situec)) _
                        & " and (identremplacant='" & Replace(Mid(identRemplacant, 1, 11), "'", "''") + "' or identremplacant='" + Replace(Mid(identRemplacant, 1, 12), "'", "''") _
                         & "') and situationremplacant=" & Mid(identRemplacant, Len(identRemplacant) - 1, 1) & " order by identremplace"
                rs = bdd.OpenRecordset(Sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs.EOF And rs.BOF Then
                Else
                    Try
                        rs.Edit()
                        rs.Fields("datesremplacement").Value = remp.rcritremp
                        rs.Update()
                    Catch e2 As Exception
                        MsgBox("Mise à jour non effectuée")
                    End Try
                End If
                rs.Close() : rs = Nothing
                remp = Nothing
            End If
        End If
    End Sub

    Public Sub AutoPurge(i As Short)
        ' purgeFrm is module-level while the dialog is open, so purger can send its progress
        ' to this form. It is cleared once the dialog closes.
        purgeFrm = New AutoPurg
        purgeFrm.iAutoPurge = i
        purgeFrm.ShowDialog()
        purgeFrm = Nothing
    End Sub

    ''' <summary>
    ''' Permet de récupérer le numéro des forçages sur le libellé de l'acte NGAP
    ''' </summary>
    ''' <param name="indice"></param>
    ''' <remarks></remarks>
    Public Sub recupererforcagesActeNGAP(indice As Object)
        rmpforcageacteNGAP(indice)
    End Sub


End Module
