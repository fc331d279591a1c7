''' <summary>
''' Claim-side data shared across the library: card blocs, return and payment records, lot states,
''' search options, and tariff lists held in module variables.
''' </summary>
Public Module structures_publiques_fse

    ''' <summary>
    ''' A single recordset shared by every caller of the module.
    ''' </summary>
    Public rsfse As DAO.Recordset

    ''' <summary>
    ''' Amounts, dates and rates are kept as strings. identRetour is a 64-bit Long.
    ''' </summary>
    Public Structure infosRetour
        Dim identRetour As Long
        Dim numFse As String
        Dim numLot As String
        Dim psDestinataire As String
        Dim nomPatient As String
        Dim prenomPatient As String
        Dim dateFacturation As String
        Dim datePrescription As String
        Dim dateFinDesSoins As String
        Dim dateRetour As String
        Dim regime As String
        Dim caisse As String
        Dim centre As String
        Dim numeroArchivage As String
        Dim devise As String
        Dim retourPaiementDevise As String
        Dim regleAMO As String
        Dim regleComplementaire As String
        Dim factureTotale As String
        Dim tauxAlsace As String
        Dim montantAlsace As String
        Dim retourTraite As String
        Dim remarques As String
    End Structure
    ''' <summary>
    ''' Nothing until loaded, so reading Count before then throws a NullReferenceException. The next
    ''' two lists behave the same way.
    ''' </summary>
    Public listeLPP As List(Of ligneLPP)

    Public listeCCAM_HorsCabinet As List(Of ligneCCAM)

    Public listeCodesAnnexe10RSP As List(Of codeAnnexe10RSP)

    ''' <summary>
    ''' TLA load state: 0 means still to load, 1 means loaded.
    ''' </summary>
    Public Const TLA_ETAT_A_CHARGER As Short = 0
    Public Const TLA_ETAT_CHARGEE As Short = 1

    ''' <summary>
    ''' id_mode_en_attente is -1, so an unassigned field of this type reads as 0, which is
    ''' id_mode_fse_papier, not as waiting.
    ''' </summary>
    Public Enum eMode_fse
        id_mode_en_attente = -1
        id_mode_fse_papier = 0
        id_mode_fse_iris = 1
        id_mode_fse_secu = 2
        id_mode_fse_sans_vitale = 3
        id_mode_fse_desynchro = 4
        id_mode_fse_tla = 5
    End Enum

    ''' <summary>
    ''' Shares member names with typeChoixDetailsNGAP but not their values. For example,
    ''' JUSTIFICATIF_EXONERATION is 8 here and 0 there, so never cast a value from one enum to the
    ''' other.
    ''' </summary>
    Public Enum typeChoixDetails
        REMBOURSEMENT_EXCEPTIONNEL
        SUPLEMENT_DE_CHARGE
        CODE_ACTIVITE
        CODE_PHASE
        MODIFICATEUR1
        MODIFICATEUR2
        MODIFICATEUR3
        MODIFICATEUR4
        JUSTIFICATIF_EXONERATION
        QUALIFICATIF_DEPENSE
        CODE_ENTENTE_PREALABLE
        CODE_REGROUPEMENT
        ASSOCIATION_NON_PREVUE
    End Enum

    Public Enum typeChoixDetailsNGAP
        JUSTIFICATIF_EXONERATION
        COMPLEMENT_PRESTATION
        QUALIFICATIF_DEPENSE
        CODE_ENTENTE_PREALABLE
    End Enum


    ' Classe permettant de stocker une ligne de choix CreeTableauFseStructure
    Public Class choixDetail

        Public libelle As String
        Public code As String
        Public choixPossible As Boolean

        Public Sub New(libelle As String, code As String, choixPossible As Boolean)
            Me.libelle = libelle
            Me.code = code
            Me.choixPossible = choixPossible
        End Sub

    End Class


    Public Structure infosRetourReglement
        Dim identRsp As Long
        Dim identFse As Long
        Dim memeRsp As Boolean
        Dim dateDesSoins As String
        Dim rspTraite As String
        Dim dateReceptionRsp As Date
        Dim dateEmissionRsp As Date
        Dim numRsp As String
        Dim totalAttendu As Double
        Dim regleSansRefFse As Boolean
        Dim totalDepense As Double
        Dim totalDepassementFSE As Double
        Dim totalRegle As Double
        Dim difference As Double
        Dim tauxAlsace As String
        Dim organisme As String
        Dim libelle1 As String
        Dim libelle2 As String
    End Structure


    ''' <summary>
    ''' States run from 0 to 7 in declaration order, and ETATLOT_ENCOURS is the default.
    ''' ETATLOT_INCONNU is pinned at 99, so states added after ETATLOT_TRAITEMANUELLEMENT do not
    ''' move it.
    ''' </summary>
    Public Enum EtatLot
        ETATLOT_ENCOURS
        ETATLOT_AENVOYER
        ETATLOT_DIFFERE
        ETATLOT_ENVOYE
        ETATLOT_ARLRECU
        ETATLOT_ENVOIEC
        ETATLOT_ATRAITERMANUELLEMENT
        ETATLOT_TRAITEMANUELLEMENT
        ETATLOT_ARECONSTITUER
        ETATLOT_ENATTENTEPJ
        ETATLOT_INCONNU = 99
    End Enum

    Public ligneAnalysee As Integer ' Utilisé dans historique transmssion et retours fse

    ''' <summary>
    ''' correspond aux paramètres de sélection choisis dans le cadre "recherche avancée" de la gestion des FSE
    ''' </summary>
    Public Structure parametresAvancesRecherche
        ''' <summary>
        ''' An unset search has rangNaissance at 0 and both care dates at Date.MinValue.
        ''' </summary>
        Dim reservePS As Boolean
        Dim nirAssure As String
        Dim nirBenef As String
        Dim dateNaissanceBenef As String
        Dim rangNaissance As Integer
        Dim regime As String
        Dim caisse As String
        Dim centre As String
        Dim debutSoins As Date
        Dim finSoins As Date

        Dim codePrestationSaisi As String
        Dim codePrestationTransmis As String
    End Structure


    Public Structure ligneRetour
        Dim idsel As Integer
        Dim dateSoins As String
        Dim numFse As String
        Dim regleAMO As String
        Dim regleAMC As String
        Dim type As String
        Dim patient As String
        Dim prenom As String
    End Structure
    ''' <summary>
    ''' presentation des choix possibles de la recherche des fse 
    ''' </summary>
    Public Class optionsSelectionFseStr
        'type numero FSE saisi dans la barre de recherche
        Public numFse As String
        'type de numero de lot saisi dans la barre de recherche
        Public numLot As String
        'type de numereo de nir saisi dans la barre de recherche
        Public numSecSoc As String
        'type de nom de patient saisi dans la barre de recherche
        Public nomPatient As String
        'date de FSE saisi dans la barre de recherche
        Public dateFse As String
        ' praticien pour lequel les lots doivent être sélectionnés. Vaut -1 si tous les lots
        Public pour_praticien As Integer = -1
        'on recherche toutes les FSE TLA ou toutes les O et R
        Public fse_Tla As Boolean = False
        'type de recherche
        Public modeRechercheLot As Short = 1

        'affiche toutes les fses
        Public selectionToutesFse As Boolean
        'on affiche les fse securises ou a savoir celles transmises avec un NIR sur user DR
        Public selectionSecuriseOuSsVitale As Boolean
        ' les paramètres d'affichages ont été forcés
        Public selectionNonSecuriseOuDegrades As Boolean
        'on affiche les fses dessynchronisees ou a savoir les fses transmises avec ident provisoire sur user de médecin ou auxiliaire medical
        Public selectionDesynchronisees As Boolean
        'on affiche les fses tla vierge ou à signer
        Public selectionNonSignees As Boolean
        'on affiche les fses tla signées
        Public selectionSignees As Boolean
        ''' <summary>
        ''' These three flags have no initializer and start False, like the other selection flags.
        ''' </summary>
        Public selectionTransEnCours As Boolean
        Public selectionTraitees As Boolean
        Public selectionRefusees As Boolean
    End Class


    ''' <summary>
    ''' code is numeric here, whereas ligneCCAM.code is a String.
    ''' </summary>
    Public Class ligneLPP
        Public code As Long
        Public codePresta As String
        Public tarif As Double
        Public dateDebut As Date
        Public dateFin As Date
        Public libelle As String
    End Class

    Public Class ligneCCAM
        Public code As String
        Public codeActivite As String
        Public codeRegroupement As String
        Public tarif As Double
        Public codeExo As Integer
        Public taux As Integer
        Public dateDebut As Date
        Public dateFin As Date
        Public dateModification As Date
        Public libelle As String
    End Class

    Public Class codeAnnexe10RSP
        Public code As String
        Public libelle As String
        Public dateDebut As Date
        Public dateFin As Date
        Public majoration As String
        Public naturePrestation As Integer
        Public identificationDuPatient As String
        Public periodicite As String
        Public commentaire As String

    End Class

    Public Structure tPresta
        Dim codePresta As String
        Dim dateActe As String
    End Structure

    ''' <summary>
    ''' Nothing until loaded, like the lists above.
    ''' </summary>
    Public listeActesTelemedecine As List(Of String) = Nothing

    ''' <summary>
    ''' Each row applies from dateDebut to dateFin, and plafond is held as a Double.
    ''' </summary>
    Public Class ligneTablePlafonds
        Public code As String
        Public panier As String
        Public forfaitCMUc As String
        Public dateDebut As Date
        Public dateFin As Date
        Public plafond As Double
    End Class


    ''' <summary>
    ''' Nothing until loaded. Each key maps to a list of rows rather than a single row.
    ''' </summary>
    Public listeTablePlafonds As Dictionary(Of String, List(Of ligneTablePlafonds)) = Nothing

End Module
