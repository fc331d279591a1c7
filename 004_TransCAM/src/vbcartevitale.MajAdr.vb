' Keeps the in-memory Vitale card model (VITALE) in step with an ADR rights query for the
' beneficiary held in currentAdrBeneficiaire. appel_adr first saves the card's own values into the
' ADR_VITALE_* variables, then starts a non-synchronous ADR request with retour_adr registered as
' its callback. handleAdrReponse reads the XML answer file and records a regime or fund mismatch
' in statutAdr, erreurAdr and texteErreurADR, which afficherErreur shows on the form.
' mettreAJourAvecAdr then writes back into VITALE, group by group, either the ADR_* set or the
' saved ADR_VITALE_* set. Every snapshot and write-back routine indexes VITALE by
' currentAdrBeneficiaire, so that variable must already point at the right beneficiary.
Option Compare Text
Option Strict Off
Option Explicit On

Imports TransCAM.My.Resources
Imports Fisigrille
Imports System.Xml
Imports TransCAM.InterfaceADRRest.ADRHttpClient
Imports TransCAM.InterfaceADRRest
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module vbcartevitale

    ''' <summary>
    ''' Finds the AMO period and the coverage-code period in force today for the current
    ''' beneficiary. It returns the AMO period's index, and the ALD and situation fields of the
    ''' coverage period, through the ByRef arguments. When several periods cover today, the last one
    ''' in the array wins. When none does, the arguments keep whatever the caller passed in.
    ''' </summary>
    Private Sub lireLesAnciennesValeurs(ByRef ancienIndexAmo As Integer,
                            ByRef ancienAld As String,
                            ByRef ancienneSituation As String)
        'computer dates from table
        Dim laDateAmo1 As Date
        Dim laDateAmo2 As Date
        Dim laDatecc1 As Date
        Dim laDatecc2 As Date
        Dim i As Integer
        Dim periode As SSVBloc
        Dim maintenant As Date
        maintenant = Date.Now()

        Dim nbperdamo As Integer
        nbperdamo = VITALE.cbenef(currentAdrBeneficiaire).nbperdamo

        ' These defaults stand for an open start and an open end, so a period whose bounds are
        ' both empty counts as current for any date in that range.
        laDateAmo1 = "01/01/1800"
        laDateAmo2 = "31/12/3999"

        For i = 1 To VITALE.cbenef(currentAdrBeneficiaire).nbperdamo
            periode = VITALE.cbenef(currentAdrBeneficiaire).perdamo(i)
            ' A field that is Nothing leaves in place the bound from the previous pass of the
            ' loop, whereas an empty string resets it to the open default.
            If Not (periode.Fields(0) Is Nothing) Then
                If (periode.Fields(0).Length > 0) Then laDateAmo1 = cvdatejjmmaaaa(periode.Fields(0)) Else laDateAmo1 = "01/01/1800"
            End If
            If Not (periode.Fields(1) Is Nothing) Then
                If (periode.Fields(1).Length > 0) Then laDateAmo2 = cvdatejjmmaaaa(periode.Fields(1)) Else laDateAmo2 = "31/12/3999"
            End If
            ' The test is inclusive: the start is not after today and the end is not before today.
            If ((DateDiff(DateInterval.Day, maintenant, laDateAmo1) <= 0) And (DateDiff(DateInterval.Day, maintenant, laDateAmo2) >= 0)) Then
                ancienIndexAmo = i
            End If
        Next

        Dim nbpercc As Integer

        nbpercc = VITALE.cbenef(currentAdrBeneficiaire).nbpercc

        laDatecc1 = "01/01/1800"
        laDatecc2 = "31/12/3999"

        ' The same scan runs over the coverage-code periods; fields 2 and 3 of the matching period
        ' become the returned ALD and situation values.
        For i = 1 To VITALE.cbenef(currentAdrBeneficiaire).nbpercc
            periode = VITALE.cbenef(currentAdrBeneficiaire).percc(i)
            If Not (periode.Fields(0) Is Nothing) Then
                If (periode.Fields(0).Length > 0) Then laDatecc1 = cvdatejjmmaaaa(periode.Fields(0)) Else laDatecc1 = "01/01/1800"
            End If
            If Not (periode.Fields(1) Is Nothing) Then
                If (periode.Fields(1).Length > 0) Then laDatecc2 = cvdatejjmmaaaa(periode.Fields(1)) Else laDatecc2 = "31/12/3999"
            End If
            If ((DateDiff(DateInterval.Day, maintenant, laDatecc1) <= 0) And (DateDiff(DateInterval.Day, maintenant, laDatecc2) >= 0)) Then
                ancienAld = periode.Fields(2)
                ancienneSituation = periode.Fields(3)
            End If
        Next

        Dim nbdonneescomp As Integer

        nbdonneescomp = VITALE.cbenef(currentAdrBeneficiaire).nbdonneescomp

        For i = 1 To VITALE.cbenef(currentAdrBeneficiaire).nbdonneescomp
            periode = VITALE.cbenef(currentAdrBeneficiaire).donneescomp(i)

        Next

    End Sub

    ''' <summary>
    ''' With True this takes the ADR_* beneficiary and insured blocks; with False it restores the
    ''' ADR_VITALE_* ones saved by initializeADRStructuresFromVitale(False).
    ''' </summary>
    Public Sub miseAJourGeneraleAvecAdr(ByVal useADR As Boolean)
        If useADR Then
            ' la dernière adresse pour le beneficiaire doit etre affecte a VITALE
            VITALE.benef(currentAdrBeneficiaire) = ADR_beneficiaire
            VITALE.assure = ADR_assure
        Else
            VITALE.benef(currentAdrBeneficiaire) = ADR_VITALE_beneficiaire
            VITALE.assure = ADR_VITALE_assure
        End If
    End Sub

    Public Sub miseAJourPeriodesAMO(ByVal useADR As Boolean)
        If useADR Then
            VITALE.amofamille = ADR_amoFamille
            VITALE.cbenef(currentAdrBeneficiaire).nbperdamo = ADR_nbPerAmo
            VITALE.cbenef(currentAdrBeneficiaire).perdamo = ADR_perdAmo
        Else
            VITALE.amofamille = ADR_VITALE_amoFamille
            VITALE.cbenef(currentAdrBeneficiaire).nbperdamo = ADR_VITALE_nbPerAmo
            VITALE.cbenef(currentAdrBeneficiaire).perdamo = ADR_VITALE_perdAmo
        End If
        ' Si la periode AMO est non nulle, alors il y a un groupe 105 present
        If VITALE.cbenef(currentAdrBeneficiaire).nbperdamo > 0 Then
            VITALE.cbenef(currentAdrBeneficiaire).presencegroupe105 = True
        Else
            VITALE.cbenef(currentAdrBeneficiaire).presencegroupe105 = False
        End If
    End Sub

    Public Sub miseAJourAT(ByVal useADR As Boolean)
        If useADR Then
            VITALE.accidenttravail = ADR_accidentTravail
        Else
            VITALE.accidenttravail = ADR_VITALE_accidentTravail
        End If
    End Sub

    Public Sub miseAJourComplementaireSante(ByVal useADR As Boolean)
        If useADR Then
            ' nbmutuelle and nbpermutuelle both take the same saved count.
            ' initializeADRMutuelleFromVitale stores only nbpermutuelle, so after this call
            ' nbmutuelle equals the period count.
            VITALE.cbenef(currentAdrBeneficiaire).nbmutuelle = ADR_nbPerMutuelle
            VITALE.cbenef(currentAdrBeneficiaire).mutuelle = ADR_mutuelles
            VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle = ADR_nbPerMutuelle
            VITALE.cbenef(currentAdrBeneficiaire).perdmut = ADR_permuts
            VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp = ADR_nbrufcomp
            VITALE.cbenef(currentAdrBeneficiaire).rufcomp = ADR_rufcomp
        Else
            VITALE.cbenef(currentAdrBeneficiaire).nbmutuelle = ADR_VITALE_nbPerMutuelle
            VITALE.cbenef(currentAdrBeneficiaire).mutuelle = ADR_VITALE_mutuelles
            VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle = ADR_VITALE_nbPerMutuelle
            VITALE.cbenef(currentAdrBeneficiaire).perdmut = ADR_VITALE_permuts
            VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp = ADR_VITALE_nbrufcomp
            VITALE.cbenef(currentAdrBeneficiaire).rufcomp = ADR_VITALE_rufcomp
        End If
    End Sub

    ''' <summary>
    ''' Only the coverage-code periods and their count are written; the ALD and situation values
    ''' read by lireLesAnciennesValeurs live inside these periods.
    ''' </summary>
    Public Sub miseAJourCodeCouverture(ByVal useADR As Boolean)
        If useADR Then
            VITALE.cbenef(currentAdrBeneficiaire).nbpercc = ADR_nbPerCc
            VITALE.cbenef(currentAdrBeneficiaire).percc = ADR_percc
        Else
            VITALE.cbenef(currentAdrBeneficiaire).nbpercc = ADR_VITALE_nbPerCc
            VITALE.cbenef(currentAdrBeneficiaire).percc = ADR_VITALE_percc
        End If
    End Sub

    ''' <summary>
    ''' This is the reverse direction of miseAJourComplementaireSante. With False it saves the
    ''' card's values so that a later miseAJourComplementaireSante(False) can put them back. Arrays
    ''' are assigned by reference, so the snapshot and VITALE share the same arrays until one side
    ''' is reallocated, for example by the ReDim Preserve in conversionmutuelle131140.
    ''' </summary>
    Sub initializeADRMutuelleFromVitale(ByVal useADR As Boolean)
        If useADR Then
            ADR_nbPerMutuelle = VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle
            ADR_mutuelles = VITALE.cbenef(currentAdrBeneficiaire).mutuelle
            ADR_permuts = VITALE.cbenef(currentAdrBeneficiaire).perdmut
            ADR_nbrufcomp = VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp
            ADR_rufcomp = VITALE.cbenef(currentAdrBeneficiaire).rufcomp
        Else
            ADR_VITALE_nbPerMutuelle = VITALE.cbenef(currentAdrBeneficiaire).nbpermutuelle
            ADR_VITALE_mutuelles = VITALE.cbenef(currentAdrBeneficiaire).mutuelle
            ADR_VITALE_permuts = VITALE.cbenef(currentAdrBeneficiaire).perdmut
            ADR_VITALE_nbrufcomp = VITALE.cbenef(currentAdrBeneficiaire).nbrufcomp
            ADR_VITALE_rufcomp = VITALE.cbenef(currentAdrBeneficiaire).rufcomp
        End If
    End Sub

    ''' <summary>
    ''' Each member copied here is one that miseAJourGeneraleAvecAdr, miseAJourAT,
    ''' miseAJourPeriodesAMO or miseAJourCodeCouverture writes back. A new member added to those
    ''' routines needs a matching line in both branches here.
    ''' </summary>
    Sub initializeADRStructuresFromVitale(ByVal useADR As Boolean)
        If useADR Then
            ADR_beneficiaire = VITALE.benef(currentAdrBeneficiaire)
            ADR_assure = VITALE.assure
            ADR_amoFamille = VITALE.amofamille
            ADR_nbPerAmo = VITALE.cbenef(currentAdrBeneficiaire).nbperdamo
            ADR_perdAmo = VITALE.cbenef(currentAdrBeneficiaire).perdamo
            ADR_accidentTravail = VITALE.accidenttravail
            ADR_nbPerCc = VITALE.cbenef(currentAdrBeneficiaire).nbpercc
            ADR_percc = VITALE.cbenef(currentAdrBeneficiaire).percc
        Else
            ADR_VITALE_beneficiaire = VITALE.benef(currentAdrBeneficiaire)
            ADR_VITALE_assure = VITALE.assure
            ADR_VITALE_amoFamille = VITALE.amofamille
            ADR_VITALE_nbPerAmo = VITALE.cbenef(currentAdrBeneficiaire).nbperdamo
            ADR_VITALE_perdAmo = VITALE.cbenef(currentAdrBeneficiaire).perdamo
            ADR_VITALE_accidentTravail = VITALE.accidenttravail
            ADR_VITALE_nbPerCc = VITALE.cbenef(currentAdrBeneficiaire).nbpercc
            ADR_VITALE_percc = VITALE.cbenef(currentAdrBeneficiaire).percc
        End If
    End Sub

    ''' <summary>
    ''' The five groups write disjoint members of VITALE, so their order only matters in that each
    ''' one uses the current beneficiary index.
    ''' </summary>
    Public Sub mettreAJourAvecAdr(ByVal useADR As Boolean)
        miseAJourGeneraleAvecAdr(useADR)
        miseAJourAT(useADR)
        miseAJourPeriodesAMO(useADR)
        miseAJourComplementaireSante(useADR)
        miseAJourCodeCouverture(useADR)
    End Sub

    Public Sub handleAdrReponse(ByVal regimeOrigine As String, ByVal caisseOrigine As String)
        Dim regimeADR As String
        Dim caisseADR As String
        Dim document As New XmlDocument

        Try
            ' The answer is read from a file under the application directory; a missing,
            ' unreadable or malformed file is reported as a communication error.
            document.Load(My.Application.Info.DirectoryPath & "\TLSI\ADRResponse.xml")
        Catch ex As Exception
            statutAdr = statutAdrType.EnErreur
            erreurAdr = adrErreurType.ErreurDeCommunication
            texteErreurADR = "Message retourné par ADR illisible"
            Exit Sub
        End Try

        Dim listeDeChamps As XmlNodeList
        ' The element is first matched by its plain tag name, then by local name in the
        ' urn:ir:se_info_adr namespace, which also catches a prefixed element. If neither matches,
        ' the method returns and leaves the ADR status as it was.
        listeDeChamps = document.DocumentElement.GetElementsByTagName("Reponse")
        If listeDeChamps.Count = 0 Then
            listeDeChamps = document.DocumentElement.GetElementsByTagName("Reponse", "urn:ir:se_info_adr")
            If listeDeChamps.Count = 0 Then
                Exit Sub
            End If
        End If

        Dim element As XmlNode

        element = listeDeChamps(0)

        If element Is Nothing Then
            Exit Sub
        End If

        '' recupérer le régime et la caisse d'ADR

        regimeADR = ""
        caisseADR = ""

        ' regimeADR and caisseADR start empty before this call fills them from the first Reponse
        ' element.
        recuperer_regime_caisse_adr(element, regimeADR, caisseADR)


        If Not accepteUnChangementDeRegimeOuCaisseAvecAdr(regimeADR, caisseADR) Then
            ' And binds tighter than Or, and Option Compare Text makes <> ignore case. When the
            ' change is not accepted, a different regime is an error whatever the fund, while a
            ' different fund is an error only when caisseOrigine is neither "000" nor empty. For
            ' example, origin regime 01 with fund 000 against ADR regime 01 with fund 123 gives no
            ' error, but ADR regime 02 would give one.
            If (regimeADR <> regimeOrigine) Or (caisseADR <> caisseOrigine) And (caisseOrigine <> "000") And (caisseOrigine <> "") Then
                statutAdr = statutAdrType.EnErreur
                erreurAdr = adrErreurType.ValeurInconnueRetournée
                texteErreurADR = "Regime ou caisse retournés par ADR invalides"
                Exit Sub
            End If
        End If
    End Sub

    Public Sub afficherErreur(ByRef parentForm As choixbenvit)
        ' The label shows only the kind of error taken from erreurAdr, while the detailed text
        ' goes into the tooltip.
        If erreurAdr = adrErreurType.ValeurInconnueRetournée Then
            parentForm.Label_ADR.Text = "Valeur Inconnue retournée par ADR"
        Else
            parentForm.Label_ADR.Text = "Erreur ADR"
        End If
        parentForm.adrErreurToolTip.SetToolTip(parentForm.Label_ADR, texteErreurADR)
        parentForm.Label_ADR.ForeColor = System.Drawing.Color.Red
        parentForm.Label_ADR.Visible = True
        parentForm.PictureBox_ADR.Visible = True
        parentForm.PictureBox_ADR.ImageLocation = "Images/adri - ombrelle_small_Erreur_adr2.png"
    End Sub

    ''' <summary>
    ''' Appel ADR
    ''' </summary>
    ''' <param name="parentForm">la forme qui a lancé l'appel</param>
    ''' <param name="benec">indice du bénéficiaire dans la Vitale</param>
    Public Sub appel_adr(ByRef parentForm As choixbenvit, ByVal benec As Integer, dateReference As Date)
        Dim adrAppel As appelAdrStructure

        ' Choosing the beneficiary already queried does nothing. Because currentAdrBeneficiaire is
        ' set before the request starts, choosing it again while the answer is pending is ignored
        ' as well.
        If currentAdrBeneficiaire = benec Then
            Exit Sub
        End If

        parentForm.adrErreurToolTip.SetToolTip(parentForm.Label_ADR, "Attente du service ADR")
        parentForm.Label_ADR.Visible = False
        parentForm.ProgressADR.Visible = True
        parentForm.ProgressADR.BringToFront()

        ' This must come before the two snapshot calls, which index VITALE by
        ' currentAdrBeneficiaire.
        currentAdrBeneficiaire = benec

        ' Saves the card's own values into the ADR_VITALE_* set so that mettreAJourAvecAdr(False)
        ' can restore them later.
        initializeADRMutuelleFromVitale(False)

        initializeADRStructuresFromVitale(False)

        adrAppel = New appelAdrStructure
        ' The request combines insured-level fields (immatriculation, key, regime, fund, centre,
        ' card serial) with fields of beneficiary benec (birth date, rank, certified NIR with its
        ' key and date).
        adrAppel.nirAssure = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        adrAppel.cle_nir_assure = VITALE.assure.Fields(VITALE_CLE_MATRICULE)
        adrAppel.dateNaissance = VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)
        adrAppel.dateReference = dateReference
        adrAppel.regime = VITALE.assure.Fields(VITALE_CODE_REGIME)
        adrAppel.code_caisse = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
        adrAppel.code_centre = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
        adrAppel.rang = VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE)
        ' utilisons la vitale, cela sera une indication pour ADR d'utiliser le contrat de la vitale
        adrAppel.useVitale = True
        adrAppel.numserie_vitale = VITALE.assure.Fields(VITALE_NUMERO_SERIE)
        adrAppel.nir_beneficiaire = VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE)
        adrAppel.cle_nir_beneficiaire = VITALE.benef(benec).Fields(VITALE_CLE_NIR_CERTIFIE)
        adrAppel.date_certification = VITALE.benef(benec).Fields(VITALE_DATE_NIR_CERTIFIE)
        ' The form is given as the synchronisation object for the non-synchronous call, and
        ' retour_adr is its callback.
        adrAppel.synchronizingObject = parentForm
        'ce rappel sera appellé de manière synchrone lorsque l'appel à ADR sera interrompu 
        adrAppel.callbackSpecifique = AddressOf retour_adr
        adrAppel.synchrone = False
        adrAppel.forcerAppelDuService = True
        AppelerAdr(adrAppel)

        Return
    End Sub

    Public Sub enleve_vitale()
        ' Marks the card as absent and empties the insured block's field count before resetting
        ' the form check box and calling razcontratcomp and initSTSfds.
        vitpresente = False
        VITALE.assure.FieldsCount = 0

        Formsoin.fsevalid.CheckState = System.Windows.Forms.CheckState.Unchecked
        razcontratcomp()
        initSTSfds()
    End Sub

    ''' <summary>
    ''' Appends one complementary-insurance block of type 107 for beneficiary indm, built from
    ''' fields 7 and 8 of that beneficiary's block. It then locates the period count that follows
    ''' the AMO periods in the same block.
    ''' </summary>
    Public Sub conversionmutuelle131140(ByRef indm As Short)
        VITALE.cbenef(indm).nbmutuelle = VITALE.cbenef(indm).nbmutuelle + 1
        ' ReDim Preserve to the new count keeps the earlier blocks and makes index nbmutuelle the
        ' new block. Fields(5) gives six slots, which matches FieldsCount.
        ReDim Preserve VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle)
        ReDim Preserve VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(5)
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).FieldsCount = 6
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Type = 107
        ' Field 0 is padded to eight digits, so 1234567 becomes 01234567. If the result still has
        ' seven characters, the check below prepends a zero to the trimmed source value instead.
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0) = VB6.Format(Trim(VITALE.benef(indm).Fields(7)), "00000000")
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(1) = Trim(VITALE.benef(indm).Fields(8))
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(2) = "32"
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(3) = ""
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(4) = ""
        VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(5) = ""

        If Len(VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0)) = 7 Then
            VITALE.cbenef(indm).mutuelle(VITALE.cbenef(indm).nbmutuelle).Fields(0) = "0" & Trim(VITALE.benef(indm).Fields(7))
        End If
        Dim nombrepermut, nombrezone As Short
        Dim indicepermut As Short

        nombrepermut = Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))
        ' The beneficiary block holds the AMO period count, then two fields per period, then the
        ' next count. With K = VITALE_NOMBRE_PERIODES_DROITS_AMO and 2 periods, that next count is
        ' read at K + 1 + 4 = K + 5. Val turns an empty field into 0.
        nombrepermut = Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 1 + 2 * Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))))

        ' With no such periods the method ends here, and the block already appended stays in
        ' place.
        If nombrepermut = 0 Then
            Exit Sub
        End If

        ' This is the first field after that count: in the same example, K + 4 + 1 + 1 = K + 6.
        nombrezone = VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(VITALE.benef(indm).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)) + 1 + 1 ''nombre de zone ajouté dans dossier en

        For indicepermut = nombrezone To nombrezone + 2 * nombrepermut

        Next indicepermut
    End Sub
End Module
