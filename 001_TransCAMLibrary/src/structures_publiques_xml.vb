''' <summary>
''' Members of a module are shared across the whole process, so encoursxml and forcermodeXML are
''' global state that every caller reads and changes.
''' </summary>
Public Module structures_publiques_xml
    Public encoursxml As Boolean
    Public forcermodeXML As Short

    ''' <summary>
    ''' A structure is copied on assignment and on ByVal passing. IPS is an array, so it is a
    ''' reference, and every copy shares the same characters.
    ''' </summary>
    Public Structure identfsexml
        ''' <summary>
        ''' A freshly declared instance holds Date.MinValue here, not an empty or unset date.
        ''' </summary>
        Dim DateFSE As Date
        Dim actserie As Boolean
        Dim aldfse As String
        Dim matfse As String
        Dim accfse As String
        Dim acctfse As String
        Dim dateaccmat As String
        Dim tpamo As String
        Dim tpcomp As String
        Dim attcmu As Boolean
        Dim TopM As Boolean
        Dim lieuexec As Short
        Dim carnetm As String
        Dim atnbjours As String
        Dim atdatefin As String
        Dim datpres As String
        Dim idprescripteur As String
        Dim idprescription As String
        Dim nomprescrip As String
        'pour l'ordonnance
        Dim datepj As String
        Dim origpj As String
        'naturedepj 1=passeport 2=Carte de séjour - récépissé 3=carte d'identité 4=livret de famille 5=Contraception d'urgence 6=Acte de naissance 7=Certificat de compétence (Carte Professionnelle) 8=Décision administrative 9=Décision juridictionnelle
        Dim natpj As Short
        'pour les complémentaires
        'code entente préalable
        Dim codeentente As String
        Dim dateentente As String
        Dim contratcomp As String 'Choix 01 : Identifiant - Choix 02 : numéro de contrat - Choix 06 : Numéro d'adhérent - Choix 13 : Numéro de SS - Choix 14 : identifiant regroupement - Choix 16 : Numéro de carte CMU
        Dim adhcomp As String 'C'est numéro d'adhérent si c'est un choix 01 ou choix 06
        Dim routagecomp As String
        Dim domainecomp As String
        Dim hotecomp As String
        Dim traitementcomp As String
        Dim assurecomp As String
        Dim codests As String
        Dim debvalidcomp As String
        Dim finvalidcomp As String
        Dim attestationcomp As Boolean
        Dim pccomp As Boolean 'C'est à dire que l'on a pas accès à aucun droit en ligne
        Dim nopccomp As String 'téléphone auquel se renseigner si pas accès
        Dim entdefcomp As Boolean 'pour savoir si il faut afficher ou non l'entente préalable
        Dim noacct As String ' pour les accidents du travail
        Dim cleacct As String 'clé accident du travail
        Dim regacct As String 'régime d'affiliation accident du travail
        Dim caiacct As String 'code caisse de gestion
        Dim centacct As String 'code centre de gestion
        Dim prescsal As Boolean  'prescription de salle de sport
        Dim prescspecia As String  'prescription de spécialiste APC
        Dim desynchro As Boolean
        Dim DRE As Boolean
        Dim dressfse As Boolean
        Dim actionprev As Boolean 'mettre des actes en prévention
        Dim actenn As Boolean 'acte auquel il faut appliquer le taux normal
        Dim exohorsfact As Boolean 'titulaire admis en exonération du ticket modérateur, il n'est pas tenu au paiement de la part des dépassements non remboursés par la sécurité sociale.
        Dim stsformule As String 'FORMULE STS
        Dim topcomp As String 'TOP FLAG STS (complémentaire aidée CMUC)
        'Paramètres spéciaux du bloc MT (gestion des bénéficiaires double dont attente de compte)
        Dim JEMT As Boolean
        Dim AUTMT As Boolean
        Dim PASMT As Boolean
        'code pour IPS
        <VBFixedString(1), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public IPS() As Char
        'Nom de l'oriente
        Dim nomoriente As String
        Dim prenomoriente As String
    End Structure

    Public Structure patientcartexml
        Dim nom As String
        Dim prenom As String
        Dim rg As String
        Dim datnais As String
        Dim datnaisc As String
        Dim sEXE As String
        Dim ssassure As String
        Dim ssbenef As String
        Dim rangsv As Short
        Dim libellevitale As String
        Dim situationssvitale As String
    End Structure
    ''' <summary>
    ''' Because ident is a structure field, reading facturexml.ident into a variable gives a copy,
    ''' and changes to that copy do not update the original.
    ''' </summary>
    Public Structure facturexml
        Dim ident As identfsexml
    End Structure

    ''' <summary>
    ''' Despite the Str suffix, this class and the two below are reference types, so an instance
    ''' passed around is shared rather than copied.
    ''' </summary>
    Public Class parametresExportXMLStr
        Public enSMG As Boolean
        Public tpAmo, tpAmc As Boolean
        Public dateFds As String
        ''' <summary>
        ''' A Windows Forms timer raises Tick through the message loop of the thread that created
        ''' it.
        ''' </summary>
        Public timerVitale As Windows.Forms.Timer
        Public mode_desynchro As Boolean
    End Class

    Public Class retourChargementCarteVitaleXMLStr
        Public ok_lire_vitale_xml As Boolean = False
        Public tpAmo, tpAmc As Boolean
        Public maj_accident As Boolean
        Public en_accident As Boolean
    End Class

    ''' <summary>
    ''' On a new instance the string fields start as empty strings, never Nothing.
    ''' retourChargementCarteVitaleXML has no initialiser, so it stays Nothing until it is set.
    ''' </summary>
    Public Class retourExportXMLStr
        Public chargementPatientOk As Boolean = False 'Indique si le chargement du patient en sans vitale a été fait
        Public utiliseCarteVitale As Boolean = False 'Boolean vrai si on utilise la carte vitale
        Public maj_retour_carte_vitale_xml As Boolean = False
        Public acte_en_serie As Boolean = False
        Public retourChargementCarteVitaleXML As retourChargementCarteVitaleXMLStr
        Public secuAssu As String = ""
        Public clesecuassu As String = ""
        Public nom As String = ""
        Public prenom As String = ""
        Public nom2 As String = ""
        Public prenom2 As String = ""
        Public forcerModeSansVitale As Boolean = False
        Public retour_ok As Boolean = False
    End Class
End Module
