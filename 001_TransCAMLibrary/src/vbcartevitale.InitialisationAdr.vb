' Copies patient and coverage data between the Vitale card structures, the shared accesAdr object
' and the ADR service response. initializeADRFromInfosPatient fills accesAdr's beneficiary,
' insured-person, complementary and coverage-period records from one parameter structure, and
' mettreAJourAvecAdr pushes the data into the entry interface. handleAdrReponse reads the ADR XML
' reply from disk and reports problems only through the shared statutAdr, erreurAdr and
' texteErreurADR variables. enleve_vitale resets the state tied to an inserted card.
' conversionmutuelle131140 appends a type 107 complementary entry to one beneficiary.
imports structures_publiques_cartevitale
imports TransCAM_Library.donnees_publiques_cartevitale
imports TransCAM_Library.structures_publiques_serveur
imports TransCAM_Library.structures_publiques_librairie
imports TransCAM_Library.specificites_librairie
imports TransCAM_Library.structures_publiques_fse
imports TransCAM_Library.vbserver
imports TransCAM_Library.contexte_aquarius
imports TransCAM_Library.donnees_publiques_caisses
Imports TransCAM_Library.indicateurs_publics_cartevitale
Imports TransCAM_Library.variables_publiques_facturation
Imports Microsoft.VisualBasic.Compatibility

Partial Module vbcartevitale


    ''' <summary>
    ''' Rebuilds every ADR record in accesAdr from scratch, so nothing from an earlier card or
    ''' request survives, and fills only the fields the parameter structure supplies.
    ''' </summary>
    Public Sub initializeADRFromInfosPatient(ByVal parametresAdr As parametresADRStructure)
        accesAdr.ADR_VITALE_beneficiaire = Nothing
        ' Setting the record to Nothing first drops all old fields. ReDim with upper bound 18
        ' gives 19 slots (0 to 18), while FieldsCount is set to 18.
        ReDim accesAdr.ADR_VITALE_beneficiaire.Fields(18)

        accesAdr.ADR_VITALE_beneficiaire.FieldsCount = 18
        accesAdr.ADR_VITALE_beneficiaire.Fields(VITALE_NOM_PATRO) = parametresAdr.nomDeFamille
        accesAdr.ADR_VITALE_beneficiaire.Fields(VITALE_NOM_USUEL) = parametresAdr.nomUsuel
        accesAdr.ADR_VITALE_beneficiaire.Fields(VITALE_PRENOM) = parametresAdr.prenom
        accesAdr.ADR_VITALE_beneficiaire.Fields(VITALE_QUALITE) = parametresAdr.qualite
        accesAdr.ADR_VITALE_beneficiaire.Fields(VITALE_ADRESSE3) = parametresAdr.adresseLigne1
        accesAdr.ADR_VITALE_beneficiaire.Fields(VITALE_ADRESSE5) = parametresAdr.adresseLigne2


        accesAdr.ADR_VITALE_assure = Nothing
        ' The insured record gets 15 slots, but only regime, caisse and centre are filled, and its
        ' FieldsCount is not set here.
        ReDim accesAdr.ADR_VITALE_assure.Fields(14)
        accesAdr.ADR_VITALE_assure.Fields(VITALE_CODE_REGIME) = parametresAdr.regime
        accesAdr.ADR_VITALE_assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = parametresAdr.caisse
        accesAdr.ADR_VITALE_assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = parametresAdr.centre

        accesAdr.ADR_VITALE_nbPerMutuelle = 1
        ' ReDim (2) creates slots 0 to 2. Only slot 1 is filled, matching a count of 1, so these
        ' period arrays are read from index 1, not 0.
        ReDim accesAdr.ADR_VITALE_mutuelles(2)
        ReDim accesAdr.ADR_VITALE_mutuelles(1).Fields(6)
        accesAdr.ADR_VITALE_mutuelles(1).FieldsCount = 6

        ReDim accesAdr.ADR_VITALE_permuts(2)
        ReDim accesAdr.ADR_VITALE_permuts(1).Fields(2)
        accesAdr.ADR_VITALE_permuts(1).FieldsCount = 2

        accesAdr.ADR_VITALE_mutuelles(1).Fields(VITALE_MUT_IDENT) = parametresAdr.contratMutuelle
        accesAdr.ADR_VITALE_mutuelles(1).Fields(VITALE_MUT_GARANTIES) = parametresAdr.garantiesMutuelle
        accesAdr.ADR_VITALE_mutuelles(1).Fields(VITALE_MUT_INDICTRT) = parametresAdr.indicateur_de_traitement_mutuelle
        accesAdr.ADR_VITALE_mutuelles(1).Fields(VITALE_MUT_AIGUILLAGESTS) = parametresAdr.aiguillageSTS

        accesAdr.ADR_VITALE_permuts(1).Fields(VITALE_MUT_DEBUTDROITS) = parametresAdr.debutMutuelle
        accesAdr.ADR_VITALE_permuts(1).Fields(VITALE_MUT_FINDROITS) = parametresAdr.finMutuelle

        ' A zero count and a cleared array mean the request carries no complementary RUF data.
        accesAdr.ADR_VITALE_nbrufcomp = 0
        accesAdr.ADR_VITALE_rufcomp = Nothing


        accesAdr.ADR_VITALE_nbPerCc = 1
        ReDim accesAdr.ADR_VITALE_percc(2)
        ReDim accesAdr.ADR_VITALE_percc(1).Fields(4)
        ' Builds one coverage period from a fixed early start date to finDroits, followed by the
        ' Vitale label and an empty fourth field. FieldsCount is not assigned for this record.
        accesAdr.ADR_VITALE_percc(1).Fields(0) = "01/01/1800"
        accesAdr.ADR_VITALE_percc(1).Fields(1) = parametresAdr.finDroits
        accesAdr.ADR_VITALE_percc(1).Fields(2) = parametresAdr.libelleVitale
        accesAdr.ADR_VITALE_percc(1).Fields(3) = ""
    End Sub
    ''' <summary>
    ''' Passes the same flag to five update steps of the entry interface, always in this order:
    ''' general data, AT, AMO periods, complementary health, then coverage code.
    ''' </summary>
    Public Sub mettreAJourAvecAdr(ByVal useADR As Boolean)
        interface_entree_vitale.miseAJourGeneraleAvecAdr(useADR)
        interface_entree_vitale.miseAJourAT(useADR)
        interface_entree_vitale.miseAJourPeriodesAMO(useADR)
        interface_entree_vitale.miseAJourComplementaireSante(useADR)
        interface_entree_vitale.miseAJourCodeCouverture(useADR)
    End Sub

    ''' <summary>
    ''' Only flags an error when the file cannot be read or the returned regime or caisse is
    ''' refused. A reply without a Reponse node leaves the status untouched.
    ''' </summary>
    Public Sub handleAdrReponse(ByVal regimeOrigine As String, ByVal caisseOrigine As String)
        Dim xmlDocument As New Xml.XmlDocument
        Try
            ' The reply is expected at TLSI\ADRResponse.xml under the application directory. Any
            ' load failure, such as a missing file or bad XML, sets a communication error and
            ' stops.
            xmlDocument.Load(My.Application.Info.DirectoryPath & "\TLSI" & "\ADRResponse.xml")
        Catch e As Exception
            statutAdr = statutAdrType.EnErreur
            erreurAdr = adrErreurType.ErreurDeCommunication
            texteErreurADR = "Message retourné par ADR illisible"
            Exit Sub
        End Try

        'Récupération des données retournées
        Dim listeElementsReponse As Xml.XmlNodeList = xmlDocument.DocumentElement.GetElementsByTagName("Reponse")

        'Si pas de noeud, essayer un noeud avec namespace
        If listeElementsReponse.Count = 0 Then
            ' Falls back to the namespaced element. If neither form exists, the method returns
            ' silently.
            listeElementsReponse = xmlDocument.DocumentElement.GetElementsByTagName("Reponse", "urn:ir:se_info_adr")
            If listeElementsReponse.Count = 0 Then
                Exit Sub
            End If
        End If


        Dim reponseNode As Xml.XmlNode = listeElementsReponse(0)
        If Not reponseNode Is Nothing Then
            Dim nouveauRegime As String = ""
            Dim nouvelleCaisse As String = ""
            ' nouveauRegime and nouvelleCaisse start empty and are compared below after this call
            ' has read the node.
            recuperer_regime_caisse_adr(reponseNode, nouveauRegime, nouvelleCaisse)
            If Not accesAdr.accepteUnChangementDeRegimeOuCaisseAvecAdr(nouveauRegime, nouvelleCaisse) Then
                ' A different regime is always an error. A different caisse counts only if the
                ' original caisse is set and not "000". For example, origin "01"/"000" against
                ' reply "01"/"123" raises no error.
                If (nouveauRegime <> regimeOrigine) Or ((nouvelleCaisse <> caisseOrigine) And (caisseOrigine <> "000") And (caisseOrigine <> "")) Then
                    statutAdr = statutAdrType.EnErreur
                    erreurAdr = adrErreurType.ValeurInconnueRetournée
                    texteErreurADR = "Regime ou caisse retournés par ADR invalides"
                End If
            End If
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Marks the card as absent and empties the insured record. It then invalidates the FSE and
    ''' resets patient, complementary-contract and STS data.
    ''' </summary>
    Public Sub enleve_vitale()

        vitale_presente = False
        VITALE.assure.FieldsCount = 0
        interface_librairie.setValiditeFse(False)
        interface_librairie.majongpat()
        razcontratcomp()
        donfds.initSTSfds()
    End Sub

    Public Sub conversionmutuelle131140(ByRef indm As Short)
        Dim i As Short
        Dim x As Short

        VITALE.cbenef(indm).nbmutuelle = VITALE.cbenef(indm).nbmutuelle + 1
        ' ReDim Preserve keeps existing entries. The new count serves as both upper bound and slot
        ' index, so a count going from 1 to 2 gives slots 0 to 2 and fills slot 2.
        ReDim Preserve VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle)
        ReDim Preserve VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(5)
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).FieldsCount = 6
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Type = 107
        ' The numeric format pads to eight digits, so "12345" becomes "00012345".
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0) = VB6.Format(Trim(VITALE.benef(indm).Fields(7)), "00000000")
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(1) = Trim(VITALE.benef(indm).Fields(8))
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(2) = "32"
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(3) = ""
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(4) = ""
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(5) = ""

        ' If formatting leaves only seven characters, the trimmed source value gets one leading
        ' zero.
        If Len(VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0)) = 7 Then
            VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0) = "0" & Trim(VITALE.benef(indm).Fields(7))
        End If

        x = Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))
        ' After the AMO period count n come 2n date fields, so the field at count index + 1 + 2n
        ' holds the next count. For n = 2, that is count index + 5.
        x = Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 1 + 2 * Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))))
        If (x <> 0) Then
            For i = VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)) + 1 + 1 To VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)) + 1 + 1 + 2 * x
            Next
        End If
    End Sub



End Module
