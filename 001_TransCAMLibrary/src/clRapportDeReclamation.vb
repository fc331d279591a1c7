Option Compare Text

Imports System.Globalization
Imports Teleservices.fonctionsCommunes

''' <summary>
''' Each instance carries the state of one report; only compteurRapport is shared between instances.
''' </summary>
Public Class clRapportDeReclamation

    ''' <summary>
    ''' Drives the text of the Description/Type element; Succes matches no branch in
    ''' createDescription, so the element is written empty.
    ''' </summary>
    Public Enum typeErreurPourReclamation
        Succes = 0
        EnCours = 1
        Rejete = 2
        EnAnomalie = 3
    End Enum

    ''' <summary>
    ''' Computed per RSP in createRSPs from the retourtraite flags or the presence of error rows; it
    ''' decides whether VirementBancaire and ListeRejet are emitted.
    ''' </summary>
    Public Enum typeRejetPourReclamation
        Succes = 0
        AMO_ou_part_RSP = 1
        AMC = 2
        AMO_et_AMC = 3
    End Enum

    ''' <summary>
    ''' Stored in ENV_ETAT of the ENVOI_RR row; only ETATRR_ENVOYE is written by this class.
    ''' </summary>
    Public Enum EtatRR
        ETATRR_INCONNU = 99           ' valeur par défaut, l’état n’est pas connu de SMT.
        ETATRR_ENVOYE = 3           ' Etats normaux :
        ETATRR_ACCEPTE = 4            '         on peut consulter via le TLI_MSSante les réponses successives du serveur MSSanté
        ETATRR_REFUSE = 5
    End Enum

    ''' <summary>
    ''' Incremented on every send and appended as five digits to the second-precision timestamp, so
    ''' two reports sent in the same second from this process still get distinct subjects and
    ''' attachment names.
    ''' </summary>
    Private Shared compteurRapport As Integer = 0
    ''' <summary>
    ''' stockage_DES row of the invoice; createFacture and createBeneficiaireSoins read association
    ''' numbers and patient names from it.
    ''' </summary>
    Private rsfse As DAO.Recordset
    ''' <summary>
    ''' stockage_DES row of the DRE associated with the invoice, or Nothing when
    ''' SDES_NO_DRE_ASSOCIEE is zero.
    ''' </summary>
    Private rsdre As DAO.Recordset
    ''' <summary>
    ''' retourpaiements rows for noFseRsp, walked by createRSPs; the *RSP builders read the current
    ''' row.
    ''' </summary>
    Private rsRetour As DAO.Recordset
    ''' <summary>
    ''' Same object as rsRetour unless gestion_unique, in which case it holds the other return rows
    ''' of the same invoice; it is never moved, so reads come from its first row.
    ''' </summary>
    Private rsRetourComplementaire As DAO.Recordset
    ''' <summary>
    ''' Set by estGestionUnique; it makes PartConcernee "GU", forces MontantRO and MontantRC,
    ''' selects the retourtraite-based rejection rules and stops createRSPs after the first RSP.
    ''' </summary>
    Dim gestion_unique As Boolean
    ''' <summary>
    ''' Declared but not read or written anywhere in this class.
    ''' </summary>
    Dim objet_de_la_reclamation As String
    ''' <summary>
    ''' Set to a fixed value in genererRapportDeReclamation and copied as-is into
    ''' NoAgrementLogiciel.
    ''' </summary>
    Dim noAgrement As String
    ''' <summary>
    ''' Lot number and send date of the invoice's lot, read from ENVOI_LOT as text; the date is
    ''' parsed with the French culture in createFacture.
    ''' </summary>
    Dim noLotFse As String
    Dim dateLotFse As String
    ''' <summary>
    ''' Empty strings when the invoice has no DRE lot; the empty noLotDre is what suppresses the DRE
    ''' lot elements.
    ''' </summary>
    Dim noLotDre As String
    Dim dateLotDre As String
    ''' <summary>
    ''' Invoice data loaded by lireFacture from the unsigned stockage_FSE groups; most builders read
    ''' it.
    ''' </summary>
    Private mFse As FSE
    ''' <summary>
    ''' On input either a stock code or a TLA invoice number; genererRapportDeReclamation replaces
    ''' it with the resolved sdes_code, then with the DRE code when a DRE exists.
    ''' </summary>
    Public noFse As Integer
    ''' <summary>
    ''' Keeps the number as the caller gave it; retourpaiements, ERREURS_RSP and ENVOI_RR are all
    ''' keyed on this value, not on the resolved code.
    ''' </summary>
    Public noFseRsp As Integer
    ''' <summary>
    ''' True when the complaint is about the AMO part; it selects RO over RC in PartConcernee, the
    ''' "C"/"O" rejection part and ENV_TYPE_RAPPORT 0 or 1.
    ''' </summary>
    Public partAmo As Boolean
    Public reclamationTxt As String
    Public codeRegionWeb As String
    Public email As String
    Public tel As String
    Public idFac As String
    Public RPPS As String
    ''' <summary>
    ''' Reset to False at each generation and set when the AMC opening date has not passed, partAmo
    ''' is True and the invoice is not under single management; when True every AMC-related element
    ''' and amount is left out.
    ''' </summary>
    Public casSpecialAvantRapportsAmcDisponible As Boolean
    Public erreur As typeErreurPourReclamation

    ''' <summary>
    ''' Namespace given to every element created by this class, root included.
    ''' </summary>
    Private mainNamespace As String = "http://www.sesam-vitale.fr/XMLSchema/SVRapportReclamation/1/0"
    ''' <summary>
    ''' Database dates are parsed with this culture, so text such as "05/01/2016" reads day first
    ''' whatever the machine culture.
    ''' </summary>
    Private frLang As New CultureInfo("fr-fr")


    ''' <summary>
    ''' Reads the delaiMinimal integer from the [reclamation] section of tcecini; a missing key
    ''' yields 8.
    ''' </summary>
    Public Shared Function delaiMinimalPourReclamation() As Integer
        Dim delai As Integer

        delai = GetPrivateProfileInt("reclamation", "delaiMinimal", 8, tcecini)
        Return delai

    End Function

    ''' <summary>
    ''' Reads dateOuvertureAMO into a 255-space buffer; GetPrivateProfileString returns the count of
    ''' characters copied, and Left keeps only those. The comparison is strict, so on the opening
    ''' day itself the result is False. CType converts with the current culture and throws on text
    ''' that is not a date.
    ''' </summary>
    Public Shared Function rapportDeReclamationAmoGUDisponible() As Boolean
        Dim dateOuvertureAMO = ""
        Dim reponse As String = Space(255)
        Dim nbcarac As Integer

        nbcarac = GetPrivateProfileString("reclamation", "dateOuvertureAMO", "31/12/2016", reponse, 255, tcecini)

        dateOuvertureAMO = Microsoft.VisualBasic.Left(reponse, nbcarac)

        If Date.Today > CType(dateOuvertureAMO, Date) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same mechanism as the AMO variant with the dateOuvertureAMC key; genererRapportDeReclamation
    ''' uses it to decide casSpecialAvantRapportsAmcDisponible.
    ''' </summary>
    Public Shared Function rapportDeReclamationAmcDisponible() As Boolean
        Dim dateOuvertureAMC = ""
        Dim reponse As String = Space(255)
        Dim nbcarac As Integer

        nbcarac = GetPrivateProfileString("reclamation", "dateOuvertureAMC", "31/12/2016", reponse, 255, tcecini)

        dateOuvertureAMC = Microsoft.VisualBasic.Left(reponse, nbcarac)

        If Date.Today > CType(dateOuvertureAMC, Date) Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Turns "yyyyMMdd..." text into "dd/MM/yyyy" by slicing: "12345678" gives "78/56/1234". Fewer
    ''' than eight characters give an empty string, which createFacture cannot convert to a Date.
    ''' </summary>
    Public Function getDateText_DD_MM_YYYY_FromXMLDate(xmlDate As String) As String

        If xmlDate.Length < 8 Then Return ""
        Return Mid(xmlDate, 7, 2) & "/" & Mid(xmlDate, 5, 2) & "/" & Mid(xmlDate, 1, 4)
    End Function

    ''' <summary>
    ''' The erreur parameter shadows the field of the same name; the caller passes the field, so
    ''' both hold the same value.
    ''' </summary>
    Private Function createDescription(ByRef document As Xml.XmlDocument, pourPartieAmo As Boolean, erreur As typeErreurPourReclamation) As Xml.XmlElement

        Dim description, element, texte As Xml.XmlElement
        description = document.CreateElement("Description", mainNamespace)

        element = document.CreateElement("DateCreation", mainNamespace)
        ' Only the date is taken; the trailing "0000" fills the hour and minute digits with zeros,
        ' giving twelve characters.
        element.InnerText = Date.Today.ToString("yyyyMMdd0000")
        description.AppendChild(element)

        element = document.CreateElement("IdentifiantRapport", mainNamespace)
        ' A new GUID per call, so each generated report has its own identifier even for the same
        ' invoice.
        element.InnerText = Guid.NewGuid().ToString()
        description.AppendChild(element)

        element = document.CreateElement("Type", mainNamespace)
        If erreur = typeErreurPourReclamation.EnAnomalie Then
            element.InnerText = "en anomalie"
        ElseIf erreur = typeErreurPourReclamation.EnCours Then
            element.InnerText = "en cours"
        ElseIf erreur = typeErreurPourReclamation.Rejete Then
            element.InnerText = "rejeté"
        End If
        description.AppendChild(element)


        element = document.CreateElement("Objet", mainNamespace)
        element.InnerText = reclamationTxt
        description.AppendChild(element)

        ' Precedence is single management first ("GU"), then the AMO part ("RO"); everything else
        ' is "RC".
        texte = document.CreateElement("PartConcernee", mainNamespace)
        If gestion_unique Then
            texte.InnerText = "GU"
        ElseIf pourPartieAmo Then
            texte.InnerText = "RO"
        Else
            texte.InnerText = "RC"
        End If
        description.AppendChild(texte)

        Dim montexte As String
        Dim salbuf As String
        Dim x As Integer
        montexte = Space(256)
        ' Section name in fisisv32ini: "0" followed by fields 8 and 9 of the current situcps
        ' entry; envoyerRapport builds the same key.
        salbuf = "0" + situcps(situec).Fields(8) + situcps(situec).Fields(9)
        Dim tel As String = Trim(Left(montexte, x))

        ' x is the number of characters copied; with no mail key it is 0 and the trimmed result is
        ' empty.
        x = GetPrivateProfileString(salbuf, "mail", "", montexte, 255, fisisv32ini)
        Dim mail As String = Trim(Left(montexte, x))

        If tel.Length > 0 Then
            Dim elementTel As Xml.XmlElement = document.CreateElement("Telephone", mainNamespace)
            elementTel.InnerText = tel
            description.AppendChild(elementTel)
        End If
        ' Mail is emitted only when the ini key holds a value.
        If mail.Length > 0 Then
            Dim elementMail As Xml.XmlElement = document.CreateElement("Mail", mainNamespace)
            elementMail.InnerText = mail
            description.AppendChild(elementMail)
        End If

        Return description

    End Function

    ''' <summary>
    ''' NoFacturation and CodeSpecialite come straight from mFse; IdentifiantNational falls back to
    ''' fields 2 and 3 of bloc1cps concatenated when id_ps is blank after trimming.
    ''' </summary>
    Private Function createIdentifiantPS(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim identifiantPS, element, elementNoPs As Xml.XmlElement
        identifiantPS = document.CreateElement("IdentifiantPS", mainNamespace)

        elementNoPs = document.CreateElement("NoFacturation", mainNamespace)
        elementNoPs.InnerText = mFse.num_ps
        identifiantPS.AppendChild(elementNoPs)

        element = document.CreateElement("IdentifiantNational", mainNamespace)
        If Trim(mFse.id_ps).Length = 0 Then
            element.InnerText = bloc1cps.Fields(2) + bloc1cps.Fields(3)
        Else
            element.InnerText = mFse.id_ps
        End If
        identifiantPS.AppendChild(element)

        element = document.CreateElement("CodeSpecialite", mainNamespace)
        element.InnerText = mFse.specialite_ps
        identifiantPS.AppendChild(element)

        Return identifiantPS

    End Function

    ''' <summary>
    ''' Each child is emitted only when its mFse value is non-empty; the length test is nested so it
    ''' only runs on values that are not Nothing. TypeContrat ignores
    ''' casSpecialAvantRapportsAmcDisponible, unlike the other three. With no child at all the
    ''' function returns Nothing, and genererRapportDeReclamation then omits the element.
    ''' </summary>
    Private Function createOrganismeComplementaire(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim orga, element As Xml.XmlElement
        orga = document.CreateElement("OrganismeComplementaire", mainNamespace)
        Dim aucunAMC As Boolean = True
        If (mFse.organismeAMC IsNot Nothing) And Not casSpecialAvantRapportsAmcDisponible Then
            If mFse.organismeAMC.Length > 0 Then
                element = document.CreateElement("NoOrganisme", mainNamespace)
                element.InnerText = mFse.organismeAMC
                orga.AppendChild(element)
                aucunAMC = False
            End If
        End If

        If (mFse.operateurAMC IsNot Nothing) And Not casSpecialAvantRapportsAmcDisponible Then
            If mFse.operateurAMC.Length > 0 Then
                element = document.CreateElement("NoOperateurReglementAMC", mainNamespace)
                element.InnerText = mFse.operateurAMC
                orga.AppendChild(element)
                aucunAMC = False
            End If
        End If

        If (mFse.contexteAMC IsNot Nothing) And Not casSpecialAvantRapportsAmcDisponible Then
            If mFse.contexteAMC.Length > 0 Then
                element = document.CreateElement("ContexteConventionnelAMC", mainNamespace)
                element.InnerText = mFse.contexteAMC
                orga.AppendChild(element)
                aucunAMC = False
            End If
        End If

        If mFse.type_contrat_AMC IsNot Nothing Then
            If mFse.type_contrat_AMC.Length > 0 Then
                element = document.CreateElement("TypeContrat", mainNamespace)
                element.InnerText = mFse.type_contrat_AMC
                orga.AppendChild(element)
                aucunAMC = False
            End If
        End If

        ' An element without children is discarded rather than emitted empty.
        If aucunAMC Then
            orga = Nothing
        End If

        Return orga

    End Function

    ''' <summary>
    ''' Builds the invoice block from mFse, rsfse and the lot fields set in
    ''' genererRapportDeReclamation; the DRE lot elements appear only when a DRE lot exists and the
    ''' pre-AMC special case is off.
    ''' </summary>
    Private Function createFacture(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim facture, element As Xml.XmlElement
        facture = document.CreateElement("Facture", mainNamespace)

        element = document.CreateElement("NoFacture", mainNamespace)
        element.InnerText = mFse.num_facturation
        facture.AppendChild(element)

        ' date_facturation "yyyyMMdd" is rewritten as "dd/MM/yyyy" and converted with the current
        ' culture, then reformatted as "yyyyMMdd0000"; the round trip relies on that culture
        ' reading the day first.
        Dim d1 As Date = CType(getDateText_DD_MM_YYYY_FromXMLDate(mFse.date_facturation), Date)

        element = document.CreateElement("Date", mainNamespace)
        element.InnerText = d1.ToString("yyyyMMdd0000")
        facture.AppendChild(element)

        Dim no_dre_associee, no_fse_associee As Integer
        ' zerosinull maps a null association number to 0, so the explosion flag is tested on
        ' numbers only.
        no_dre_associee = zerosinull(rsfse.Fields("sdes_no_dre_associee"))
        no_fse_associee = zerosinull(rsfse.Fields("sdes_no_fse_associee"))

        ' "E" is written when the invoice is linked to a DRE or an FSE in either direction.
        If (no_dre_associee > 0) Or (no_fse_associee > 0) Then
            element = document.CreateElement("TopEclatementPS", mainNamespace)
            element.InnerText = "E"
            facture.AppendChild(element)
        End If

        If noLotFse.Length > 0 Then
            element = document.CreateElement("NoLotFSE", mainNamespace)
            element.InnerText = noLotFse
            facture.AppendChild(element)
        End If

        If ((noLotDre.Length > 0) And Not casSpecialAvantRapportsAmcDisponible) Then
            element = document.CreateElement("NoLotDRE", mainNamespace)
            element.InnerText = noLotDre
            facture.AppendChild(element)
        End If

        If noLotFse.Length > 0 Then

            ' A non-empty lot number implies a send date; an empty or non-date dateLotFse makes
            ' Date.Parse throw FormatException.
            Dim d As Date = Date.Parse(dateLotFse, frLang)  ' on suppose que la date retournée par la bdd est dans le format local

            element = document.CreateElement("DateCreationLotFSE", mainNamespace)
            element.InnerText = d.ToString("yyyyMMdd0000")
            facture.AppendChild(element)

        End If

        If ((noLotDre.Length > 0) And Not casSpecialAvantRapportsAmcDisponible) Then

            ' Parsed with the French culture for the same reason as the FSE lot date.
            Dim d As Date = Date.Parse(dateLotDre, frLang)

            element = document.CreateElement("DateCreationLotDRE", mainNamespace)
            element.InnerText = d.ToString("yyyyMMdd0000")
            facture.AppendChild(element)
        End If

        Return facture

    End Function

    ''' <summary>
    ''' Only the insured person's NIR number and key are sent, both from mFse.
    ''' </summary>
    Private Function createAssure(ByRef document As Xml.XmlDocument) As Xml.XmlElement


        Dim assure, element, ident As Xml.XmlElement
        assure = document.CreateElement("Assure", mainNamespace)

        ident = document.CreateElement("NIR", mainNamespace)

        element = document.CreateElement("Num", mainNamespace)
        element.InnerText = mFse.immatriculation_assure
        ident.AppendChild(element)

        element = document.CreateElement("Cle", mainNamespace)
        element.InnerText = mFse.cle_immatriculation_assure
        ident.AppendChild(element)

        assure.AppendChild(ident)

        Return assure

    End Function

    ''' <summary>
    ''' Names come from the stockage_DES row, identification from mFse; NIRIndividuel is added only
    ''' when the beneficiary has a number of his own.
    ''' </summary>
    Private Function createBeneficiaireSoins(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim beneficiaire, element As Xml.XmlElement
        beneficiaire = document.CreateElement("BeneficiaireSoins", mainNamespace)

        element = document.CreateElement("NomUsage", mainNamespace)
        element.InnerText = Trim(videsinull(rsfse.Fields("sdes_nompatient")))
        beneficiaire.AppendChild(element)

        element = document.CreateElement("Prenom", mainNamespace)
        element.InnerText = Trim(videsinull(rsfse.Fields("sdes_prenompatient")))

        beneficiaire.AppendChild(element)

        If (mFse.immatriculation_beneficiaire IsNot Nothing) AndAlso (mFse.immatriculation_beneficiaire.Length > 0) Then
            Dim immatBeneficiaire, elementNumImmat, elementCleImamt As Xml.XmlElement

            immatBeneficiaire = document.CreateElement("NIRIndividuel", mainNamespace)

            elementNumImmat = document.CreateElement("Num", mainNamespace)
            elementNumImmat.InnerText = mFse.immatriculation_beneficiaire
            immatBeneficiaire.AppendChild(elementNumImmat)

            elementCleImamt = document.CreateElement("Cle", mainNamespace)
            elementCleImamt.InnerText = mFse.cle_immatriculation_beneficiaire
            immatBeneficiaire.AppendChild(elementCleImamt)

            beneficiaire.AppendChild(immatBeneficiaire)
        End If

        element = document.CreateElement("DateNaissance", mainNamespace)
        ' The three slices rejoin the first eight characters unchanged, then "0000" is appended:
        ' "12345678" becomes "123456780000".
        element.InnerText = Mid(mFse.date_naissance_beneficiaire, 1, 4) + Mid(mFse.date_naissance_beneficiaire, 5, 2) + Mid(mFse.date_naissance_beneficiaire, 7, 2) + "0000"
        beneficiaire.AppendChild(element)

        element = document.CreateElement("RangNaissance", mainNamespace)
        element.InnerText = mFse.rang_naissance_beneficiaire
        beneficiaire.AppendChild(element)

        Return beneficiaire

    End Function

    ''' <summary>
    ''' Editor and application names are read as they are; the number comes from the agreement
    ''' field.
    ''' </summary>
    Private Function createLogicielPS(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim logiciel, element As Xml.XmlElement
        logiciel = document.CreateElement("LogicielPS", mainNamespace)

        element = document.CreateElement("NomEditeur", mainNamespace)
        element.InnerText = nomEditeur
        logiciel.AppendChild(element)

        element = document.CreateElement("NomLogiciel", mainNamespace)
        element.InnerText = nomApplication
        logiciel.AppendChild(element)

        element = document.CreateElement("VersionLogiciel", mainNamespace)
        ' Major and minor are each padded to at least two digits: version 3.7 gives "03.07" and
        ' 12.0 gives "12.00"; longer numbers are not cut.
        Dim version As String = My.Application.Info.Version.Major.ToString().PadLeft(2, "0"c) + "." + My.Application.Info.Version.Minor.ToString().PadLeft(2, "0"c)
        element.InnerText = version
        logiciel.AppendChild(element)

        element = document.CreateElement("NoAgrementLogiciel", mainNamespace)
        element.InnerText = noAgrement
        logiciel.AppendChild(element)

        Return logiciel

    End Function

    ''' <summary>
    ''' MontantRO and MontantRC are emitted only when strictly positive; MontantAssure is always
    ''' emitted outside the pre-AMC special case, even at zero; MontantGlobal is always emitted.
    ''' Values are written as text, exactly as mFse holds them.
    ''' </summary>
    Private Function createMontantsPSDemandes(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim montants, element As Xml.XmlElement
        montants = document.CreateElement("MontantsPSDemandes", mainNamespace)

        ' Convert.ToInt32 is applied only for the sign test; text that is not an integer throws
        ' FormatException.
        If Convert.ToInt32(mFse.montant_RO_demande) > 0 Then
            element = document.CreateElement("MontantRO", mainNamespace)
            element.InnerText = mFse.montant_RO_demande
            montants.AppendChild(element)
        End If

        If ((Convert.ToInt32(mFse.montant_RC_demande) > 0) And Not casSpecialAvantRapportsAmcDisponible) Then
            element = document.CreateElement("MontantRC", mainNamespace)
            element.InnerText = mFse.montant_RC_demande
            montants.AppendChild(element)
        End If

        If Not casSpecialAvantRapportsAmcDisponible Then
            element = document.CreateElement("MontantAssure", mainNamespace)
            element.InnerText = mFse.montant_part_assure
            montants.AppendChild(element)
        End If

        element = document.CreateElement("MontantGlobal", mainNamespace)
        element.InnerText = mFse.montant_global
        montants.AppendChild(element)

        Return montants

    End Function

    ''' <summary>
    ''' RSP invoice block built from the current rsRetour row, with dates in ddMMyy, unlike the
    ''' yyyyMMdd0000 of the main Facture element.
    ''' </summary>
    Private Function createFactureRSP(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim facture, element As Xml.XmlElement
        facture = document.CreateElement("Facture", mainNamespace)

        element = document.CreateElement("NoFacture", mainNamespace)
        element.InnerText = rsRetour.Fields("fsecreation").Value
        ' Left-padded to nine digits: 12345 becomes "000012345".
        element.InnerText = element.InnerText.PadLeft(9, "0"c)
        facture.AppendChild(element)

        Dim temp As String
        Dim elementAll As Xml.XmlElement
        temp = videsinull(rsRetour.Fields("datefacturation"))

        If temp.Length > 0 Then

            Dim d As Date = Date.Parse(temp, frLang)

            elementAll = document.CreateElement("DateFacture", mainNamespace)
            elementAll.InnerText = d.ToString("ddMMyy")
            facture.AppendChild(elementAll)

        End If

        element = document.CreateElement("TypeFacture", mainNamespace)
        element.InnerText = videsinull(rsRetour.Fields("typefacturePS"))
        facture.AppendChild(element)

        ' NoLotFacture is always emitted, empty when the lot is null.
        elementAll = document.CreateElement("NoLotFacture", mainNamespace)
        elementAll.InnerText = videsinull(rsRetour.Fields("lot"))
        facture.AppendChild(elementAll)

        Dim elementDateLot As Xml.XmlElement
        temp = videsinull(rsRetour.Fields("datecreationlot"))

        If temp.Length > 0 Then

            Dim d As Date = Date.Parse(temp, frLang)

            elementDateLot = document.CreateElement("DateCreationLot", mainNamespace)
            elementDateLot.InnerText = d.ToString("ddMMyy")
            facture.AppendChild(elementDateLot)
        End If

        Return facture

    End Function

    ''' <summary>
    ''' Same shape as createBeneficiaireSoins but entirely from the current return row; bendnaiss is
    ''' copied without any reformatting.
    ''' </summary>
    Private Function createBeneficiaireSoinsRSP(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim beneficiaire, element As Xml.XmlElement
        beneficiaire = document.CreateElement("BeneficiaireSoins", mainNamespace)

        element = document.CreateElement("NomUsage", mainNamespace)
        element.InnerText = Trim(videsinull(rsRetour.Fields("nompatient")))
        beneficiaire.AppendChild(element)

        element = document.CreateElement("Prenom", mainNamespace)
        element.InnerText = Trim(videsinull(rsRetour.Fields("prenompatient")))
        beneficiaire.AppendChild(element)

        Dim numImmat As String = Trim(videsinull(rsRetour.Fields("NIRindiv")))

        ' NIRIndividuel appears only when the return row has an individual number; the key is then
        ' copied even if empty.
        If numImmat.Length > 0 Then
            Dim immat, element_num, element_cle As Xml.XmlElement
            immat = document.CreateElement("NIRIndividuel", mainNamespace)

            element_num = document.CreateElement("Num", mainNamespace)
            element_num.InnerText = numImmat
            immat.AppendChild(element_num)

            element_cle = document.CreateElement("Cle", mainNamespace)
            element_cle.InnerText = Trim(videsinull(rsRetour.Fields("cleNIRindiv")))
            immat.AppendChild(element_cle)

            beneficiaire.AppendChild(immat)
        End If

        Dim dateNaiss, numNaiss As Xml.XmlElement
        dateNaiss = document.CreateElement("DateNaissance", mainNamespace)
        Dim d As String = Trim(videsinull(rsRetour.Fields("bendnaiss")))
        dateNaiss.InnerText = d
        beneficiaire.AppendChild(dateNaiss)

        numNaiss = document.CreateElement("RangNaissance", mainNamespace)
        numNaiss.InnerText = Trim(videsinull(rsRetour.Fields("benrnaiss")))
        beneficiaire.AppendChild(numNaiss)

        Return beneficiaire

    End Function

    ''' <summary>
    ''' Both surnames are optional and skipped when blank, Prenom is always present, and NIR is
    ''' added only when immatass has a value.
    ''' </summary>
    Private Function createAssureRSP(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim assure, element As Xml.XmlElement
        assure = document.CreateElement("Assure", mainNamespace)

        Dim temp As String
        temp = Trim(videsinull(rsRetour.Fields("nomass")))

        If temp.Length > 0 Then
            element = document.CreateElement("NomPatronymique", mainNamespace)
            element.InnerText = temp
            assure.AppendChild(element)
        End If

        temp = Trim(videsinull(rsRetour.Fields("nomusageass")))

        If temp.Length > 0 Then
            element = document.CreateElement("NomUsage", mainNamespace)
            element.InnerText = temp
            assure.AppendChild(element)
        End If

        element = document.CreateElement("Prenom", mainNamespace)
        element.InnerText = Trim(videsinull(rsRetour.Fields("prenomass")))
        assure.AppendChild(element)

        temp = Trim(videsinull(rsRetour.Fields("immatass")))

        If temp.Length > 0 Then
            Dim immat, element_num, element_cle As Xml.XmlElement
            immat = document.CreateElement("NIR", mainNamespace)

            element_num = document.CreateElement("Num", mainNamespace)
            element_num.InnerText = temp
            immat.AppendChild(element_num)

            element_cle = document.CreateElement("Cle", mainNamespace)
            element_cle.InnerText = Trim(videsinull(rsRetour.Fields("cleimmatass")))
            immat.AppendChild(element_cle)

            assure.AppendChild(immat)
        End If


        Return assure

    End Function

    ''' <summary>
    ''' Amounts are read as decimal text and multiplied by 100 into whole cents. The absolute value
    ''' is padded to eight digits and followed by P for positive or zero and N for negative, so
    ''' 12.34 gives "00001234P" and -5 gives "00000500N". The cent total is handed back through
    ''' montantTotalPaye.
    ''' </summary>
    Private Function createMontantsPayesRSP(ByRef document As Xml.XmlDocument, ByRef montantTotalPaye As Integer) As Xml.XmlElement

        Dim montants, element As Xml.XmlElement
        montants = document.CreateElement("MontantsPayes", mainNamespace)

        ' on détermine s'il s'agit d'un rsp AMO
        Dim typeFacture As String
        typeFacture = videsinull(rsRetour.Fields("typefacturePS"))
        Dim doitExisterUnMontantAMO As Boolean = True

        ' Type "D" marks a return with no AMO amount; the comparison is case-insensitive under
        ' Option Compare Text.
        If typeFacture = "D" Then doitExisterUnMontantAMO = False


        ' The string-to-number conversion uses the current culture, and empty text cannot be
        ' converted. CInt rounds halves to even, so 1234.5 cents becomes 1234.
        Dim montantRO As Integer = CInt(Trim(videsinull(rsRetour.Fields("montantact"))) * 100)

        ' MontantRO appears when non-zero, when an AMO amount is expected (type other than "D"),
        ' or under single management.
        If (Math.Abs(montantRO) > 0) Or doitExisterUnMontantAMO Or gestion_unique Then
            element = document.CreateElement("MontantRO", mainNamespace)
            element.InnerText = Math.Abs(montantRO)
            element.InnerText = element.InnerText.PadLeft(8, "0"c)
            If montantRO >= 0 Then
                element.InnerText += "P"
            Else
                element.InnerText += "N"

            End If
            montants.AppendChild(element)
        End If

        ' Outside single management rsRetourComplementaire is rsRetour, so mtcomp comes from the
        ' same row; under single management it comes from the first complementary row.
        Dim montantRC As Integer = CInt(Trim(videsinull(rsRetourComplementaire.Fields("mtcomp"))) * 100)

        ' MontantRC appears when non-zero, for a type "D" return or under single management, but
        ' never in the pre-AMC special case.
        If ((Math.Abs(montantRC) > 0) Or Not doitExisterUnMontantAMO Or gestion_unique) And Not casSpecialAvantRapportsAmcDisponible Then
            element = document.CreateElement("MontantRC", mainNamespace)
            element.InnerText = Math.Abs(montantRC)
            element.InnerText = element.InnerText.PadLeft(8, "0"c)

            If montantRC >= 0 Then
                element.InnerText += "P"
            Else
                element.InnerText += "N"

            End If

            montants.AppendChild(element)

        End If

        ' The total is signed: RO 1000 and RC -300 give 700, written "00000700P".
        Dim montantTotal As Integer = montantRO + montantRC

        If Not casSpecialAvantRapportsAmcDisponible Then
            element = document.CreateElement("MontantGlobal", mainNamespace)
            element.InnerText = Convert.ToString(Math.Abs(montantTotal))
            element.InnerText = element.InnerText.PadLeft(8, "0"c)
            If montantTotal >= 0 Then
                element.InnerText += "P"
            Else
                element.InnerText += "N"

            End If

            montants.AppendChild(element)
        End If

        montantTotalPaye = montantTotal

        Return montants

    End Function

    ''' <summary>
    ''' Type "F" returns take the label from libellevir2 and the payer from libellevir1; other types
    ''' concatenate both libelles as the label and take the payer from payeur. Each element is
    ''' emitted only when its text is non-empty.
    ''' </summary>
    Private Function createVirementBancaireRSP(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim virement, element As Xml.XmlElement
        virement = document.CreateElement("VirementBancaire", mainNamespace)

        Dim temp As String = ""

        If videsinull(rsRetour.Fields("typefacturePS")) = "F" Then
            temp = videsinull(rsRetour.Fields("libellevir2"))
        Else
            temp = videsinull(rsRetour.Fields("libellevir1")) + videsinull(rsRetour.Fields("libellevir2"))
        End If

        If temp.Length > 0 Then
            element = document.CreateElement("LibelleVirement", mainNamespace)
            element.InnerText = temp
            virement.AppendChild(element)
        End If

        Dim temp2 As String
        temp2 = Trim(videsinull(rsRetour.Fields("datecomptable")))

        If temp2.Length > 0 Then
            ' The accounting day is parsed with the French culture and written in ddMMyy.
            Dim d As Date = Date.Parse(temp2, frLang)

            element = document.CreateElement("DateJourneeComptable", mainNamespace)
            element.InnerText = d.ToString("ddMMyy")
            virement.AppendChild(element)
        End If

        Dim temp3 = ""
        If videsinull(rsRetour.Fields("typefacturePS")) = "F" Then
            temp3 = videsinull(rsRetour.Fields("libellevir1"))
        Else
            temp3 = Trim(videsinull(rsRetour.Fields("payeur")))
        End If

        If temp3.Length > 0 Then
            element = document.CreateElement("OrganismePayeur", mainNamespace)
            element.InnerText = temp3
            virement.AppendChild(element)
        End If

        Return virement

    End Function

    ''' <summary>
    ''' Appends one Rejet per error row from the current position of rsErr to EOF, so the recordset
    ''' is consumed. ERSP_LIBELLE is split on "#" into code, label and level; with fewer than three
    ''' parts all three stay empty. A level "L" row needs at least five parts, and the care date is
    ''' its fifth part without the first nine characters.
    ''' </summary>
    Private Sub createRejetsRSP(ByRef document As Xml.XmlDocument, ByRef Rejets As Xml.XmlElement, ByRef rsErr As DAO.Recordset)

        While Not rsErr.EOF

            Dim tableaudesinfos As String()

            tableaudesinfos = Split(rsErr.Fields("ERSP_LIBELLE").Value, "#", , vbTextCompare)

            Dim code As String = ""
            Dim descr As String = ""
            Dim niveau As String = ""
            Dim dateSoin As String = ""

            If tableaudesinfos.Length >= 3 Then
                code = tableaudesinfos(0)
                descr = tableaudesinfos(1)
                niveau = tableaudesinfos(2)
                If niveau = "L" Then
                    dateSoin = Mid(tableaudesinfos(4), 10)
                End If
            End If

            Dim T3 As Xml.XmlElement
            T3 = document.CreateElement("Rejet", mainNamespace)

            ' pour déterminer si le montant est de 100%
            ' ou une tranche...on va entre autres utiliser le montant et la base complémentaire
            ' unitaire de la prestation qui ont été pris dans le rsp
            Dim al As Xml.XmlElement = document.CreateElement("PartConcernee", mainNamespace)
            ' These come from the current return row, not from the error row, so every Rejet of
            ' one RSP gets the same PartConcernee; empty or non-numeric text fails the conversion
            ' to Double.
            Dim remb As Double
            Dim bc As Double
            remb = Trim(videsinull(rsRetour.Fields("montantact")))
            bc = Trim(videsinull(rsRetourComplementaire.Fields("basecomp")))

            ' lorsque le montant AMO est nul, on a supposé que le montant complémentaire etait différent de 0


            If (((remb = 0) Or (gestion_unique)) And (bc > 0) And (partAmo = False)) Then
                al.InnerText = "C"
            Else
                al.InnerText = "O"
            End If

            T3.AppendChild(al)

            Dim elementCode As Xml.XmlElement = document.CreateElement("CodeRejet", mainNamespace)
            elementCode.InnerText = code
            T3.AppendChild(elementCode)

            Dim elementLibelle As Xml.XmlElement = document.CreateElement("LibelleRejet", mainNamespace)
            elementLibelle.InnerText = descr
            T3.AppendChild(elementLibelle)

            Dim elementNiveau As Xml.XmlElement = document.CreateElement("NiveauRejet", mainNamespace)
            elementNiveau.InnerText = niveau
            T3.AppendChild(elementNiveau)

            ' Only line-level rejections carry a DetailPrestationRejetee block.
            If niveau = "L" Then
                Dim N As Xml.XmlElement
                N = document.CreateElement("DetailPrestationRejetee", mainNamespace)

                Dim T1 As Xml.XmlElement
                T1 = document.CreateElement("NaturePrestation", mainNamespace)
                T1.InnerText = niveau
                N.AppendChild(T1)

                Dim T2 As Xml.XmlElement
                If dateSoin.Length > 0 Then
                    T2 = document.CreateElement("DateSoins", mainNamespace)
                    T2.InnerText = dateSoin
                    N.AppendChild(T2)
                End If

                ' The executing PS number is the last nine characters of destinataire, taken as
                ' stored.
                Dim identifiantPS As String = Right(rsRetour.Fields("destinataire").Value, 9)

                Dim T5 As Xml.XmlElement

                ' on prend le no du ps executant mais est-il possible qu'on veuille donner a une mauvaise info ?
                ' on veut être fidèle au retour du RSP et non l'interprèter ?
                T5 = document.CreateElement("NoExecutant", mainNamespace)
                T5.InnerText = identifiantPS
                N.AppendChild(T5)

                T3.AppendChild(N)

            End If

            Rejets.AppendChild(T3)

            rsErr.MoveNext()

        End While

    End Sub

    ''' <summary>
    ''' Opens all return rows of noFseRsp and emits one RSP element per row. Type "D" rows are
    ''' skipped under single management or in the pre-AMC special case. The first row must exist,
    ''' because its ident is read before any EOF test.
    ''' </summary>
    Private Function createRSPs(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim ListeRSP, element As Xml.XmlElement
        ListeRSP = document.CreateElement("ListeRSP", mainNamespace)

        Dim larequete As String = "select * from retourpaiements where fsecreation=" + noFseRsp.ToString()
        rsRetour = bdd.OpenRecordset(larequete, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        Dim ident_rsp_amo As Integer = rsRetour.Fields("ident").Value
        If gestion_unique Then
            ' Under single management the first row is treated as the AMO return and the other
            ' rows of the same invoice as the complementary ones.
            rsRetourComplementaire = bdd.OpenRecordset(larequete + " and ident<>" + ident_rsp_amo.ToString(), DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        Else
            rsRetourComplementaire = rsRetour
        End If

        While Not rsRetour.EOF

            Dim typeFacture As String
            typeFacture = videsinull(rsRetour.Fields("typefacturePS"))
            Dim doitExisterUnMontantAMO As Boolean = True
            If typeFacture = "D" Then doitExisterUnMontantAMO = False

            ' Skipped rows still advance the recordset; otherwise the loop would never end.
            If (Not doitExisterUnMontantAMO) And (gestion_unique Or casSpecialAvantRapportsAmcDisponible) Then   ' on doit pas traiter ce cas le seul rsp est pour l'amc donc on passe au dre suivant
                rsRetour.MoveNext()
            Else


                Dim RSP As Xml.XmlElement
                RSP = document.CreateElement("RSP", mainNamespace)

                Dim T30 As Xml.XmlElement
                Dim T31 As Xml.XmlElement
                T30 = document.CreateElement("IdentifiantPS", mainNamespace)
                T31 = document.CreateElement("NoPS", mainNamespace)
                T31.InnerText = rsRetour.Fields("destinataire").Value
                T30.AppendChild(T31)
                RSP.AppendChild(T30)

                ' AMO returns, or any return under single management, identify the issuing
                ' organism; a type "D" return identifies the payer as AMC organism instead.
                If doitExisterUnMontantAMO Or gestion_unique Then

                    Dim numeroEmetteur As String = ""

                    ' Reading a field that the recordset does not contain throws, and the catch
                    ' rebuilds the number from the regime, caisse and centre fields concatenated.
                    Try
                        ' car le champs numeroemetteur n'existe que dans les versions récentes de la bdd
                        numeroEmetteur = videsinull(rsRetour.Fields("numeroemetteur"))

                    Catch ex As Exception
                        numeroEmetteur = videsinull(rsRetour.Fields("regimeemetteur")) + videsinull(rsRetour.Fields("caisseemetteur")) + videsinull(rsRetour.Fields("centreemetteur"))
                    End Try

                    If numeroEmetteur <> "" Then
                        Dim organisme_amo As Xml.XmlElement
                        Dim code_amo As Xml.XmlElement
                        organisme_amo = document.CreateElement("OrganismeAMO", mainNamespace)
                        code_amo = document.CreateElement("CodeOrganisme", mainNamespace)
                        code_amo.InnerText = numeroEmetteur
                        organisme_amo.AppendChild(code_amo)
                        RSP.AppendChild(organisme_amo)
                    End If

                Else

                    Dim infopayeur As String
                    infopayeur = videsinull(rsRetour.Fields("payeur"))

                    If infopayeur.Length > 0 Then          ' on vérifie qu'il y a "oecerecepteur" est renseigné
                        Dim organismeAMC As Xml.XmlElement
                        Dim codeOrga As Xml.XmlElement
                        organismeAMC = document.CreateElement("OrganismeAMC", mainNamespace)
                        codeOrga = document.CreateElement("CodeOrganisme", mainNamespace)
                        codeOrga.InnerText = infopayeur
                        organismeAMC.AppendChild(codeOrga)
                        RSP.AppendChild(organismeAMC)

                    End If

                End If

                Dim facture = createFactureRSP(document)
                RSP.AppendChild(facture)


                Dim beneficaire = createBeneficiaireSoinsRSP(document)
                RSP.AppendChild(beneficaire)

                Dim assure = createAssureRSP(document)
                RSP.AppendChild(assure)

                Dim montantPaye As Integer = 0
                Dim montantsPayes = createMontantsPayesRSP(document, montantPaye)
                RSP.AppendChild(montantsPayes)

                Dim rejets As Xml.XmlElement

                ' Errors are matched on the original invoice number and the lot of the current
                ' return; apostrophes in the lot are doubled so they stay inside the SQL literal.
                sqlstr = "select * from ERREURS_RSP where ERSP_NO_FSE=" + noFseRsp.ToString() + " AND ERSP_NO_LOT_RSP='" & Replace(videsinull(rsRetour.Fields("lot")), "'", "''") & "'"

                Dim rsErr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

                Dim valeurLocale00xy As String
                valeurLocale00xy = videsinull(rsRetour.Fields("retourtraite"))
                Dim valeurLocale20xy As String = ""
                If gestion_unique Then valeurLocale20xy = videsinull(rsRetourComplementaire.Fields("retourtraite"))

                Dim typeReject As typeRejetPourReclamation   '  0 = Succes, 1 = AMO ou part RSP 2 = AMC 3 = AMO et AMC

                ' Under single management the two retourtraite flags decide: AMO "P" with
                ' complementary not "S" is Succes; AMO not "P" with complementary "S" is
                ' AMO_et_AMC; AMO "P" with complementary "S" is AMC; neither "P" nor "S" is
                ' AMO_ou_part_RSP. Without single management, any error row means AMO_ou_part_RSP.
                typeReject = typeRejetPourReclamation.Succes
                If gestion_unique Then

                    If (valeurLocale00xy = "P") And (valeurLocale20xy <> "S") Then
                        typeReject = typeRejetPourReclamation.Succes
                    ElseIf (valeurLocale00xy <> "P") And (valeurLocale20xy = "S") Then
                        typeReject = typeRejetPourReclamation.AMO_et_AMC
                    ElseIf (valeurLocale00xy = "P") Then
                        typeReject = typeRejetPourReclamation.AMC
                    Else
                        typeReject = typeRejetPourReclamation.AMO_ou_part_RSP
                    End If

                ElseIf Not (rsErr.EOF) Then
                    typeReject = typeRejetPourReclamation.AMO_ou_part_RSP
                End If

                ' Payment details are sent for a successful return, and under single management
                ' unless both parts were rejected.
                If (typeReject = typeRejetPourReclamation.Succes) Or (gestion_unique And typeReject <> typeRejetPourReclamation.AMO_et_AMC) Then
                    Dim virementBancaire = createVirementBancaireRSP(document)
                    RSP.AppendChild(virementBancaire)
                End If

                ' The remark of the first error row is sent, wrapped in a Commentaire element
                ' nested inside another Commentaire element.
                If Not rsErr.EOF And Not rsErr.BOF Then
                    Dim remarquesAccompagementRSP As String = Trim(videsinull(rsErr.Fields("ERSP_REMARQUES")))

                    If remarquesAccompagementRSP.Length > 0 Then
                        Dim commentaire, z As Xml.XmlElement
                        commentaire = document.CreateElement("Commentaire", mainNamespace)
                        z = document.CreateElement("Commentaire", mainNamespace)
                        z.InnerText = remarquesAccompagementRSP
                        commentaire.AppendChild(z)

                        RSP.AppendChild(commentaire)
                    End If
                End If

                ' Reject details are listed only for a non-successful return; rsErr is still on
                ' its first row here, so every error row is included.
                If typeReject <> typeRejetPourReclamation.Succes Then

                    rejets = document.CreateElement("ListeRejet", mainNamespace)

                    createRejetsRSP(document, rejets, rsErr)

                    If rejets IsNot Nothing Then
                        RSP.AppendChild(rejets)
                    End If
                End If
                ListeRSP.AppendChild(RSP)

                ' The error recordset belongs to this iteration and is closed before moving on.
                rsErr.Close()

                rsRetour.MoveNext()


                ' Under single management only the first emitted RSP is reported.
                If gestion_unique Then Exit While


            End If

        End While
        rsRetour.Close()

        Return ListeRSP

    End Function

    Private Function createCriteresRoutage(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim ListeCritereRoutage, critere, element As Xml.XmlElement
        ListeCritereRoutage = document.CreateElement("ListeCritereRoutage", mainNamespace)

        Dim i = 0

        While i <> 0

            critere = document.CreateElement("CritereRoutage", mainNamespace)

            element = document.CreateElement("Type", mainNamespace)
            element.InnerText = ""
            critere.AppendChild(element)

            element = document.CreateElement("Valeur", mainNamespace)
            element.InnerText = ""
            critere.AppendChild(element)

            ListeCritereRoutage.AppendChild(critere)
            i = i + 1

        End While

        Return ListeCritereRoutage

    End Function

    ''' <summary>
    ''' Scans the unsigned FSE groups of the stock code in sfse_code order and decodes each with
    ''' GroupeSV. It returns True on the first group of type 1321 whose field 7 is "RO", or of type
    ''' 1410 whose field 0 is 3 or 4. MoveFirst requires at least one row.
    ''' </summary>
    Public Shared Function estGestionUnique(noFse As Integer) As Boolean

        Dim rs As DAO.Recordset
        rs = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " + noFse.ToString() + " and SFSE_SIGNEE = false order by sfse_code", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        Dim groupe As New GroupeSV()

        rs.MoveFirst()
        While Not rs.EOF

            groupe.Buffer = rs.Fields("SFSE_SSVBLOC").value
            If (groupe.TypeDeGroupe = 1321) AndAlso (groupe.Champ(7) = "RO") Then
                Return True
            End If

            If (groupe.TypeDeGroupe = 1410) AndAlso (groupe.Champ(0) = 3 Or groupe.Champ(0) = 4) Then
                Return True
            End If

            rs.movenext()

        End While

        rs.Close()

        Return False
    End Function

    ''' <summary>
    ''' Entry point that fills the shared state, assembles the document in its fixed element order,
    ''' saves it and sends it. Returns an empty string on success or the first error message met.
    ''' </summary>
    Public Function genererRapportDeReclamation() As String

        ' Both flags are reset so a reused instance does not carry them over from a previous
        ' report.
        casSpecialAvantRapportsAmcDisponible = False

        gestion_unique = False

        noFseRsp = noFse

        ' Values below 1000000 are treated as stock codes; larger ones as TLA invoice numbers,
        ' which are then replaced by the row's sdes_code.
        If noFse < 1000000 Then
            ' c'est un no de code stock 
            rsfse = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " + noFse.ToString() + "", DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)
        Else
            ' c'est un no de facture tla
            rsfse = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_FACT_TLA = " + noFse.ToString() + "", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            If Not rsfse.EOF Then
                noFse = rsfse.Fields("sdes_code").Value
            End If

        End If


        rsdre = Nothing

        ' The stockage_DES row must exist: its fields are read without an EOF test.
        If rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value <> 0 Then
            ' The DRE is the row whose FSE association points back to this invoice; its code
            ' replaces noFse, so the FSE data and the single-management test are read for the DRE
            ' stock code.
            rsdre = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_FSE_ASSOCIEE = " + noFse.ToString() + "", DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)

            If Not rsdre.EOF Then
                noFse = rsdre.Fields("sdes_code").Value
            End If

            ' noFse still holds the invoice code when this message is built, because the
            ' replacement only happens when a row was found.
            If rsdre.EOF Then  ' il devrait y avoir forcément un dre !

                Return "Impossible d'envoyer le Rapport de Réclamation : la dre associée à la feuille de soin " + noFse.ToString() + " n'a pas été trouvée dans la base de données"

            End If
        End If


        Dim numLot As Integer = rsfse.Fields("sdes_no_lot").value
        Dim numLotDre As Integer = 0
        If rsdre IsNot Nothing Then numLotDre = rsdre.Fields("sdes_no_lot").value

        ' rechercher le code de l'agrement sesam-vitale
        noAgrement = "XXXXXXXXXXXX"

        Dim rsLot = bdd.OpenRecordset("select * from ENVOI_LOT where ENV_CODE = " + numLot.ToString() + "", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        If rsLot.EOF Then
            Return "Impossible d'envoyer le Rapport de Réclamation : le lot " + numLot.ToString() + " n'a pas été trouvée dans la base de données"
        End If

        ' noLotFse and dateLotFse always come from the invoice's own lot row; a missing row
        ' returns an error before any XML is built.
        noLotFse = rsLot.Fields("ENV_ARL_NO_LOT").value
        dateLotFse = rsLot.Fields("ENV_DATE_ENVOI").value

        'si pour la feuille de soin on utilise un bordereau papier daté

        If numLotDre > 0 Then

            Dim rsLotDre As DAO.Recordset
            rsLotDre = bdd.OpenRecordset("select * from ENVOI_LOT where ENV_CODE = " + numLotDre.ToString() + "", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

            ' The DRE lot number comes from the ENV_ARL_NO_LOT_DRE column of the DRE's lot row.
            noLotDre = rsLotDre.Fields("ENV_ARL_NO_LOT_DRE").value
            dateLotDre = rsLotDre.Fields("ENV_DATE_ENVOI").value

        Else
            noLotDre = ""
            dateLotDre = ""
        End If


        Dim rs As DAO.Recordset
        rs = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " + noFse.ToString + " and SFSE_SIGNEE = false order by sfse_code", DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)

        mFse = New FSE()

        ' mFse must be loaded before the builders run, since nearly all of them read it.
        mFse.lireFacture(rs)

        gestion_unique = estGestionUnique(noFse)

        ' The special case applies only to AMO complaints without single management while AMC
        ' reports are not yet open; estGestionUnique must run first because its result feeds this
        ' test.
        If (Not rapportDeReclamationAmcDisponible()) And (partAmo = True) And (gestion_unique = False) Then casSpecialAvantRapportsAmcDisponible = True

        Dim maDeclaration As Xml.XmlDeclaration

        Dim document As Xml.XmlDocument = New Xml.XmlDocument()
        maDeclaration = document.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
        document.AppendChild(maDeclaration)

        Dim racine As Xml.XmlElement
        racine = document.CreateElement("RapportReclamation", mainNamespace)
        ' The version attribute goes with the XML header added in envoyerRapport.
        racine.SetAttribute("version", "1.0.2")

        ' The append order below sets the order of the root's children in the output.
        Dim description As Xml.XmlElement = createDescription(document, partAmo, erreur)
        racine.AppendChild(description)

        Dim identifiantPS As Xml.XmlElement = createIdentifiantPS(document)
        racine.AppendChild(identifiantPS)

        Dim orga As Xml.XmlElement
        Dim code As Xml.XmlElement
        ' OrganismeAMO is always emitted, even when organismeAMO is empty.
        orga = document.CreateElement("OrganismeAMO", mainNamespace)
        code = document.CreateElement("CodeOrganisme", mainNamespace)
        code.InnerText = mFse.organismeAMO
        orga.AppendChild(code)
        racine.AppendChild(orga)

        If Not casSpecialAvantRapportsAmcDisponible Then
            Dim orgaComplementaire As Xml.XmlElement = createOrganismeComplementaire(document)
            If orgaComplementaire IsNot Nothing Then racine.AppendChild(orgaComplementaire)
        End If

        Dim facture As Xml.XmlElement = createFacture(document)
        racine.AppendChild(facture)

        Dim assure As Xml.XmlElement = createAssure(document)
        racine.AppendChild(assure)

        Dim bs As Xml.XmlElement = createBeneficiaireSoins(document)
        racine.AppendChild(bs)

        Dim logiciel As Xml.XmlElement = createLogicielPS(document)
        racine.AppendChild(logiciel)

        Dim montants As Xml.XmlElement = createMontantsPSDemandes(document)
        racine.AppendChild(montants)

        ' createRSPs must come after the FSE blocks because it changes rsRetour and
        ' rsRetourComplementaire, which nothing earlier uses.
        Dim rsps As Xml.XmlElement = createRSPs(document)
        racine.AppendChild(rsps)

        ' listeCritereRoutage n'est plus utilisé pour le lancement initiale de la réclamation. il est actuellement laissé de coté

        document.AppendChild(racine)

        Dim path As String = My.Application.Info.DirectoryPath

        ' The local copy has a fixed name and is overwritten by each report.
        document.Save(path + "\rapportDeReclamation.xml")

        ' On envoie le rapport au serveur central

        Dim retour As String
        ' Returns an empty string when the mail was sent and logged.
        retour = envoyerRapport(document)

        rsfse.Close()
        rsLot.Close()

        If (retour <> "") Then Return retour

        Return ""

    End Function

    Private Sub SendCompletedCallback()

    End Sub

    ''' <summary>
    ''' Names the message, serialises the document into memory, picks the destination from the card
    ''' type and region, sends it through the Teleservices SMTP helper and, on success, appends an
    ''' ENVOI_RR row.
    ''' </summary>
    Private Function envoyerRapport(ByRef xmlDocument As Xml.XmlDocument) As String


        compteurRapport += 1

        Dim l_datetime_envoi As String

        l_datetime_envoi = DateTime.Now.ToString("yyyyMMddHHmmss")

        ' With counter 7 the suffix is "00007", giving 19 digits after the 14-digit timestamp.
        l_datetime_envoi += compteurRapport.ToString("D5")

        Dim objet_message As String = "RR140700/" + mFse.num_ps + "/" + l_datetime_envoi

        Dim memstream As New System.IO.MemoryStream()
        Dim writer As New System.IO.StreamWriter(memstream)
        xmlDocument.Save(writer)

        ' The header bytes are written at position 0, over the first bytes of the serialised
        ' document, not in front of them.
        memstream.Position = 0

        Dim entete As String = "<?xml version=""1.0"" encoding=""UTF-8""?>"

        Dim enteteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(entete)
        memstream.Write(enteteArray, 0, enteteArray.Length)

        ' avant 1.0.2, il n'y avait pas d'entete dans le rapport de reclamtion

        Dim montexte As String
        Dim salbuf As String
        Dim x As Integer
        montexte = Space(256)
        x = GetPrivateProfileString("reclamation", "codeRegion", "00", montexte, 255, tcecini)
        ' Only the first two characters of the region setting are used; a missing key gives "00".
        Dim codeRegion As String = Microsoft.VisualBasic.Left(montexte, 2)

        ' A card whose field 2 starts with "99" sets the global carte_de_test; this code only ever
        ' sets it to True.
        If (bloc1cps.Fields IsNot Nothing) Then
            If (bloc1cps.Fields.Count >= 2) AndAlso (Microsoft.VisualBasic.Left(bloc1cps.Fields(2), 2) = "99") Then
                ' carte de test
                carte_de_test = True
            End If
        End If

        Dim adresse_web_service As String = ""
        Dim nomCertificat As String = ""        ' nom du certificat : frrss.test.rss.fr
        Dim typeFichier As String = ""

        ' Test cards go to the test mailbox and certificate; real cards need a region code other
        ' than "00", which builds the regional address.
        If carte_de_test Then
            ' carte de test
            adresse_web_service = "cesi.test@cesi.rss.fr"
            nomCertificat = "cesi_pj.test@test.rss.fr"
            typeFichier = "CESITEST/XML/ZK"

        Else
            If codeRegion = "00" Then
                ' Assigning the function name then Exit Function returns this message without
                ' sending anything.
                envoyerRapport = "erreur code region invalide : 00"
                Exit Function
            End If

            adresse_web_service = "cesi.r" + codeRegion + "@cesi.rss.fr"
            nomCertificat = "cesi_pj.reel@reel.rss.fr"
            typeFichier = "CESI/XML/ZK"

        End If

        ' The SMTP client is reinitialised from the ini file before each send.
        Teleservices.SMTPUtil.initialiserClientSMTPDeFISISV32_Ini()

        Dim mtempon As String
        mtempon = Space(256)

        Dim klen As Object
        salbuf = "0" + situcps(situec).Fields(8) + situcps(situec).Fields(9)
        klen = GetPrivateProfileString(salbuf, "mail", "", mtempon, 255, fisisv32ini)
        Dim mel As String = Trim(Left(mtempon, klen))
        Dim appel1 As New Teleservices.SMTPUtil.appelSmtpStructure() With {.adresseDestinataire = adresse_web_service,
                                                        .sujetMessage = objet_message,
                                                        .typeFichier = typeFichier,
                                                        .piecesJointes = New List(Of Teleservices.accesMSSante.pieceJointe)
        }

        Dim pj As New Teleservices.accesMSSante.pieceJointe
        ' The attachment and the compressed file share the num_ps and timestamp stem, differing
        ' only in extension.
        pj.nomPiece = mFse.num_ps & "-rr-" & l_datetime_envoi & ".gz"
        pj.contenu = StreamUtil.GetBytesFromStream(memstream)
        appel1.piecesJointes.Add(pj)

        'uniquement La pièce jointe principale
        appel1.nomCertificat = nomCertificat
        appel1.certificatSesamVitale = True
        appel1.nomDuFichierCompresse = mFse.num_ps & "-rr-" & l_datetime_envoi & ".xml"

        Dim retour_envoi As Boolean
        ' l'envoi s'effectue dans le corps de MessageBW
        retour_envoi = Teleservices.SMTPUtil.envoyerSMTP(appel1, True, True)
        If retour_envoi Then
            ' The log row stores the original invoice number, the sender name, the send date and
            ' time as text, subject, destination, state ENVOYE, region and complaint text;
            ' ENV_TYPE_RAPPORT is 0 for an AMO complaint and 1 otherwise.
            rs = bdd.OpenRecordset("select * from ENVOI_RR", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)
            rs.AddNew()
            rs.Fields("ENV_NO_FSE").Value = Convert.ToInt32(noFseRsp)

            rs.Fields("ENV_NOM_PRAT").Value = situcps(situec).Fields(8)
            rs.Fields("ENV_DATE_ENVOI").Value = Today & " " & TimeOfDay
            rs.Fields("ENV_RSS_SUJET").Value = objet_message
            rs.Fields("ENV_RSS_DEST").Value = adresse_web_service
            rs.Fields("ENV_ETAT").Value = EtatRR.ETATRR_ENVOYE
            rs.Fields("ENV_REGION").Value = codeRegion
            rs.Fields("ENV_BLOC").Value = reclamationTxt
            rs.Fields("ENV_DATE_ARL").Value = Nothing
            rs.Fields("ENV_ACCEPTE").Value = Nothing
            If partAmo Then
                rs.Fields("ENV_TYPE_RAPPORT").Value = 0
            Else
                rs.Fields("ENV_TYPE_RAPPORT").Value = 1
            End If
            rs.Update()
        Else
            ' A failed send leaves no ENVOI_RR row and reports the destination address to the
            ' caller.
            Return "Erreur dans la transmission du rapport de réclamation à l'adresse " & adresse_web_service
        End If
        memstream.Close()

        Return ""

    End Function

    ''' <summary>
    ''' Sends the given text, UTF-8 encoded, as a .txt attachment named after num_ps through the
    ''' same SMTP helper, with a fixed destination, subject and file type.
    ''' </summary>
    Private Sub testMessageOCT(message As String)

        Dim memstream As New System.IO.MemoryStream()

        Dim contenu = System.Text.Encoding.UTF8.GetBytes(message)
        memstream.Write(contenu, 0, contenu.Length)


        If (bloc1cps.Fields IsNot Nothing) Then
            If (bloc1cps.Fields.Count >= 2) AndAlso (Microsoft.VisualBasic.Left(bloc1cps.Fields(2), 2) = "99") Then
                ' carte de test
                carte_de_test = True
            End If
        End If

        Dim appel1 As New Teleservices.SMTPUtil.appelSmtpStructure() With {.adresseDestinataire = "fse.test@mail.example",
                                                   .sujetMessage = "ART/00000991109703/201701241732",
                                                   .typeFichier = "ART/ER",
                                                   .piecesJointes = New List(Of Teleservices.accesMSSante.pieceJointe)
                    }

        Dim pj As New Teleservices.accesMSSante.pieceJointe
        pj.nomPiece = mFse.num_ps & ".txt"
        pj.contenu = StreamUtil.GetBytesFromStream(memstream)
        appel1.piecesJointes.Add(pj)

        'uniquement La pièce jointe principale
        appel1.nomCertificat = ""
        appel1.certificatSesamVitale = True
        appel1.nomDuFichierCompresse = mFse.num_ps & ".txt"

        Dim l_envoi_OK As Boolean
        l_envoi_OK = Teleservices.SMTPUtil.envoyerSMTP(appel1, True, True)

    End Sub

End Class
