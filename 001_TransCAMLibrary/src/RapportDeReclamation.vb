Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Windows form that turns one stored invoice into a claim report and mails it. The caller sets
''' noFse, partAmo and erreur and the user types the claim text. Then genererRapportDeReclamation
''' resolves the stored record, reads its groups into the private fields and builds the XML from the
''' create* helpers. envoyerRapport sends the result by SMTP. Shared members read configuration and
''' stored groups without needing a form instance.
''' </summary>
Public Class RapportDeReclamation

    ''' <summary>
    ''' This counter is shared by every form instance for the life of the process.
    ''' </summary>
    Private Shared compteurRapport As Integer = 0

    ''' <summary>
    ''' Invoice number supplied by the caller. Below 1000000 it is a stockage_DES code; otherwise it
    ''' is looked up by SDES_NO_FACT_TLA. genererRapportDeReclamation may overwrite it with the
    ''' found sdes_code, and then with the code of an associated DRE, so after generation it no
    ''' longer holds the caller's value.
    ''' </summary>
    Public noFse As Integer

    ''' <summary>
    ''' Overwritten with noFse at the start of each generation, so any value set by a caller
    ''' beforehand is lost. It keeps the number before any remapping, which is the one used to find
    ''' payment returns and error rows.
    ''' </summary>
    Public noFseRsp As Integer

    ''' <summary>
    ''' Set by the caller before generation. createDescription and the special-case test read the
    ''' caller's value. createRSPs then assigns it once per return row it examines, so
    ''' envoyerRapport sees the value left by that loop.
    ''' </summary>
    Public partAmo As Boolean

    ''' <summary>
    ''' Recomputed on every generation: cleared first, then set only when the AMC report is not yet
    ''' open, partAmo is True and gestion unique is off. Several builders read it to drop
    ''' complementary-insurance data.
    ''' </summary>
    Public casSpecialAvantRapportsAmcDisponible As Boolean

    ''' <summary>
    ''' Stockage_DES row of the invoice being reported. It is opened in genererRapportDeReclamation,
    ''' read by createFacture and createBeneficiaireSoins, and closed at the end of a successful
    ''' generation.
    ''' </summary>
    Dim rsfse As DAO.Recordset

    ''' <summary>
    ''' Row of the associated DRE, or Nothing when there is none. Its batch number is read and the
    ''' recordset is closed right away.
    ''' </summary>
    Dim rsdre As DAO.Recordset

    ''' <summary>
    ''' Payment-return rows for noFseRsp. createRSPs opens and closes it, and the *RSP helpers read
    ''' its current row, so they are only meaningful while that loop runs.
    ''' </summary>
    Dim rsRetour As DAO.Recordset

    ''' <summary>
    ''' Under gestion unique, a separate recordset of the other return rows for the same invoice;
    ''' otherwise it points at rsRetour itself. createRSPs never advances it on its own, so helpers
    ''' read its first row under gestion unique and the current rsRetour row otherwise.
    ''' </summary>
    Dim rsRetourComplementaire As DAO.Recordset

    ''' <summary>
    ''' Set to True by lireFacture when a group marks the invoice as gestion unique, and never set
    ''' back to False except at the start of genererRapportDeReclamation.
    ''' </summary>
    Dim gestion_unique As Boolean

    Dim objet_de_la_reclamation As String

    ''' <summary>
    ''' Group 1120 fields 0 and 1 joined. Besides NoFacturation, it starts the mail subject and the
    ''' attachment names built in envoyerRapport.
    ''' </summary>
    Dim num_ps As String

    ''' <summary>
    ''' Group 1120 fields 12 and 13 joined. When blank after trimming, createIdentifiantPS takes the
    ''' card fields instead.
    ''' </summary>
    Dim id_ps As String

    Dim specialite_ps As String

    ''' <summary>
    ''' Group 1310 fields 0, 1 and 2 joined, written as the top-level OrganismeAMO code.
    ''' </summary>
    Dim organismeAMO As String

    Dim organismeAMC As String

    Dim operateurAMC As String

    Dim contexteAMC As String

    Dim type_contrat_AMC As String

    ''' <summary>
    ''' Invoice number and date from group 1110. The date is kept as yyyymmdd text, which
    ''' createFacture reformats.
    ''' </summary>
    Dim num_facturation As String

    Dim date_facturation As String

    Dim immatriculation_assure As String

    Dim cle_immatriculation_assure As String

    ''' <summary>
    ''' Filled only from group 1160. When no such group is read it stays as it was, and
    ''' createBeneficiaireSoins omits NIRIndividuel if it is Nothing or empty.
    ''' </summary>
    Dim immatriculation_beneficiaire As String

    Dim cle_immatriculation_beneficiaire As String

    ''' <summary>
    ''' Taken from group 1130 together with the insured's NIR, as yyyymmdd text that
    ''' createBeneficiaireSoins copies with "0000" appended.
    ''' </summary>
    Dim date_naissance_beneficiaire As String

    Dim rang_naissance_beneficiaire As String

    ''' <summary>
    ''' Amounts from group 1910 kept as text. createMontantsPSDemandes converts the RO and RC values
    ''' to Int32 to decide whether to write them.
    ''' </summary>
    Dim montant_RO_demande As String

    Dim montant_RC_demande As String

    ''' <summary>
    ''' Derived in lireFacture as the global amount minus the RO and RC amounts, not read from a
    ''' group field.
    ''' </summary>
    Dim montant_part_assure As String

    Dim montant_global As String

    ''' <summary>
    ''' Assigned in genererRapportDeReclamation before the builders run, and written by
    ''' createLogicielPS as NoAgrementLogiciel.
    ''' </summary>
    Dim noAgrement As String

    ''' <summary>
    ''' Batch data from ENVOI_LOT. The DRE pair is set to "" when the invoice has no DRE batch, and
    ''' createFacture uses the empty number to skip both DRE elements.
    ''' </summary>
    Dim noLotFse As String

    Dim dateLotFse As String

    Dim noLotDre As String

    Dim dateLotDre As String

    ''' <summary>
    ''' Caller-set outcome passed to createDescription, which maps it to the Type text.
    ''' </summary>
    Public erreur As typeErreurPourReclamation

    ''' <summary>
    ''' Namespace given to every element the builders create. Changing it renames the whole
    ''' document.
    ''' </summary>
    Dim mainNamespace As String = "http://www.sesam-vitale.fr/XMLSchema/SVRapportReclamation/1/0"

    ''' <summary>
    ''' Culture used to parse stored date text, so those values are read day-first whatever the
    ''' machine culture is.
    ''' </summary>
    Dim frLang As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("fr-fr")

    ''' <summary>
    ''' Reads the integer key delaiMinimal from section reclamation of the file named by tcecini.
    ''' Being Shared, it can be called without opening the form.
    ''' </summary>
    Public Overloads Shared Function delaiMinimalPourReclamation() As Integer

        Dim phase As String

        Dim arg1 As String

        phase = "reclamation"

        arg1 = "delaiMinimal"

        ' Returns 8 when the key is absent from the configuration file.
        delaiMinimalPourReclamation = declare32.GetPrivateProfileint(phase, arg1, 8, tcecini)

    End Function

    ''' <summary>
    ''' Reads dateOuvertureAMO from section reclamation of tcecini, with "31/12/2016" when the key
    ''' is missing, and returns True only after that date. Shared, so callers can test it before
    ''' creating the form.
    ''' </summary>
    Public Overloads Shared Function rapportDeReclamationAmoGUDisponible() As Boolean

        Dim resultLenght As Integer

        Dim phase As String

        Dim arg1 As String

        Dim arg2 As String

        Dim retour As String = ""

        Dim resultstr As New FixedLengthString(255)

        ' The buffer is filled with spaces first so the API has 255 characters of room to write
        ' into.
        resultstr.Value = Space(255)

        phase = "reclamation"

        arg1 = "dateOuvertureAMO"

        arg2 = "31/12/2016"

        ' The API returns how many characters it copied. Taking exactly that many from the left
        ' drops the trailing padding of the fixed-length buffer.
        resultLenght = GetPrivateProfileString(phase, arg1, arg2, resultstr.Value, 255, tcecini)

        retour = Strings.Left(resultstr.Value, resultLenght)

        ' The string is converted to Date with the current culture, and the default is day-first.
        ' The report becomes available only on days strictly after the configured date.
        If Date.Today > retour Then
            rapportDeReclamationAmoGUDisponible = True
        Else
            rapportDeReclamationAmoGUDisponible = False
        End If

    End Function

    ''' <summary>
    ''' Same logic as the AMO check, but with key dateOuvertureAMC. With the default "31/12/2016" it
    ''' returns False on that day and True from 01/01/2017. genererRapportDeReclamation uses it to
    ''' decide the special case.
    ''' </summary>
    Public Overloads Shared Function rapportDeReclamationAmcDisponible() As Boolean

        Dim resultLenght As Integer

        Dim phase As String

        Dim arg1 As String

        Dim arg2 As String

        Dim retour As String = ""

        Dim resultstr As New FixedLengthString(255)

        resultstr.Value = Space(255)

        phase = "reclamation"

        arg1 = "dateOuvertureAMC"

        arg2 = "31/12/2016"

        resultLenght = GetPrivateProfileString(phase, arg1, arg2, resultstr.Value, 255, tcecini)

        retour = Strings.Left(resultstr.Value, resultLenght)

        ' Compares today's date with the configured text converted by the current culture, exactly
        ' as the AMO check does.
        If Date.Today > retour Then
            rapportDeReclamationAmcDisponible = True
        Else
            rapportDeReclamationAmcDisponible = False
        End If

    End Function

    ''' <summary>
    ''' Reorders yyyymmdd text into dd/mm/yyyy by fixed positions. Characters after the eighth are
    ''' ignored, and no check is made that they are digits.
    ''' </summary>
    Function getDateText_DD_MM_YYYY_FromXMLDate(ByVal xmlDate As String) As String

        If xmlDate.Length < 8 Then
            getDateText_DD_MM_YYYY_FromXMLDate = ""
        Else
            ' For example, "20170305" gives "05/03/2017".
            getDateText_DD_MM_YYYY_FromXMLDate = Mid(xmlDate, 7, 2) + "/" + Mid(xmlDate, 5, 2) + "/" + Mid(xmlDate, 1, 4)
        End If

    End Function

    ''' <summary>
    ''' Builds the Description element: today's date, a fresh GUID, the outcome Type, the typed
    ''' claim text and the part concerned. Telephone and Mail are added when the PS configuration
    ''' holds them. The erreur parameter shadows the field of the same name, and
    ''' genererRapportDeReclamation passes the field.
    ''' </summary>
    Private Function createDescription(ByRef document As Xml.XmlDocument, ByVal pourPartieAmo As Boolean, ByVal erreur As typeErreurPourReclamation) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim currentElement4 As Xml.XmlElement

        Dim l As Integer

        Dim retour As String

        Dim telephone As String

        Dim mail As String

        Dim iniSection As String

        root = document.CreateElement("Description", mainNamespace)

        currentElement = document.CreateElement("DateCreation", mainNamespace)

        ' Today's date with a fixed 0000 time. For example, 5 March 2017 gives "201703050000".
        currentElement.InnerText = Today.ToString("yyyyMMdd0000")

        currentElement2 = document.CreateElement("IdentifiantRapport", mainNamespace)

        ' A new GUID is generated on every call, so two reports for the same invoice never share
        ' an identifier.
        currentElement2.InnerText = Guid.NewGuid.ToString

        currentElement3 = document.CreateElement("Type", mainNamespace)

        If erreur = typeErreurPourReclamation.EnAnomalie Then
            currentElement3.InnerText = "en anomalie"
        ElseIf erreur = typeErreurPourReclamation.EnCours Then
            currentElement3.InnerText = "en cours"
        ElseIf erreur = typeErreurPourReclamation.Rejete Then
            currentElement3.InnerText = "rejeté"
        End If

        currentElement4 = document.CreateElement("Objet", mainNamespace)

        ' The claim text is used exactly as typed. envoyerRapport also stores the same text in
        ' ENV_BLOC.
        currentElement4.InnerText = Me.reclamationText.Text

        Dim currentElement5 As Xml.XmlElement = document.CreateElement("PartConcernee", mainNamespace)

        ' Gestion unique takes precedence over the part flag. For example, gestion unique with
        ' pourPartieAmo False still gives "GU".
        If gestion_unique Then
            currentElement5.InnerText = "GU"
        Else
            If pourPartieAmo Then
                currentElement5.InnerText = "RO"
            Else
                currentElement5.InnerText = "RC"
            End If
        End If

        root.AppendChild(currentElement)

        root.AppendChild(currentElement2)

        root.AppendChild(currentElement3)

        root.AppendChild(currentElement4)

        root.AppendChild(currentElement5)

        ' One buffer serves both reads. Each read is cut to its own returned length, so leftover
        ' characters from the telephone read cannot leak into the mail value.
        retour = New String(" "c, 256)

        ' The section is "0" plus card fields 8 and 9, the same form used for protocol 2 when
        ' sending. Telephone and Mail are added only when nonblank after trimming.
        iniSection = "0" + situcps(situec).Fields(8) + situcps(situec).Fields(9)

        l = GetPrivateProfileString(iniSection, "telephone", "", retour, 255, "fisisv32.ini")

        telephone = Trim(Strings.Left(retour, l))

        If telephone.Length > 0 Then

            Dim currentElement6 As Xml.XmlElement = document.CreateElement("Telephone", mainNamespace)

            currentElement6.InnerText = telephone

            root.AppendChild(currentElement6)

        End If

        l = GetPrivateProfileString(iniSection, "mail", "", retour, 255, "fisisv32.ini")

        mail = Trim(Strings.Left(retour, l))

        If mail.Length > 0 Then

            Dim currentElement7 As Xml.XmlElement = document.CreateElement("Mail", mainNamespace)

            currentElement7.InnerText = mail

            root.AppendChild(currentElement7)

        End If

        createDescription = root

    End Function

    ''' <summary>
    ''' Builds IdentifiantPS from the group 1120 values read by lireFacture, so it must run after
    ''' lireFacture.
    ''' </summary>
    Private Function createIdentifiantPS(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement = document.CreateElement("IdentifiantPS", mainNamespace)

        Dim currentElement As Xml.XmlElement = document.CreateElement("NoFacturation", mainNamespace)

        currentElement.InnerText = num_ps

        root.AppendChild(currentElement)

        Dim currentElement2 As Xml.XmlElement = document.CreateElement("IdentifiantNational", mainNamespace)

        ' Falls back to card fields 2 and 3 when group 1120 gave no national identifier.
        If Trim(id_ps).Length = 0 Then
            currentElement2.InnerText = bloc1cps.Fields(2) + bloc1cps.Fields(3)
        Else
            currentElement2.InnerText = id_ps
        End If

        root.AppendChild(currentElement2)

        Dim currentElement3 As Xml.XmlElement = document.CreateElement("CodeSpecialite", mainNamespace)

        currentElement3.InnerText = specialite_ps

        root.AppendChild(currentElement3)

        createIdentifiantPS = root

    End Function

    ''' <summary>
    ''' Collects the complementary organism number, operator, context and contract type. It returns
    ''' Nothing when none is filled. genererRapportDeReclamation calls it only when the special case
    ''' is off, so the special-case tests inside always pass on that path.
    ''' </summary>
    Private Function createOrganismeComplementaire(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim currentElement4 As Xml.XmlElement

        root = document.CreateElement("OrganismeComplementaire", mainNamespace)

        Dim auMoinsUnChampRenseigne As Boolean = False

        ' And (not AndAlso) evaluates both sides, but Length is only read in the inner If, so a
        ' field that stays Nothing is simply skipped.
        If organismeAMC IsNot Nothing And casSpecialAvantRapportsAmcDisponible = False Then
            If organismeAMC.Length > 0 Then
                currentElement = document.CreateElement("NoOrganisme", mainNamespace)

                currentElement.InnerText = organismeAMC

                root.AppendChild(currentElement)

                auMoinsUnChampRenseigne = True
            End If
        End If

        If operateurAMC IsNot Nothing And casSpecialAvantRapportsAmcDisponible = False Then
            If operateurAMC.Length > 0 Then
                currentElement2 = document.CreateElement("NoOperateurReglementAMC", mainNamespace)

                currentElement2.InnerText = operateurAMC

                root.AppendChild(currentElement2)

                auMoinsUnChampRenseigne = True
            End If
        End If

        If contexteAMC IsNot Nothing And casSpecialAvantRapportsAmcDisponible = False Then
            If contexteAMC.Length > 0 Then
                currentElement3 = document.CreateElement("ContexteConventionnelAMC", mainNamespace)

                currentElement3.InnerText = contexteAMC

                root.AppendChild(currentElement3)

                auMoinsUnChampRenseigne = True
            End If
        End If


        If type_contrat_AMC IsNot Nothing Then
            If type_contrat_AMC.Length > 0 Then
                currentElement4 = document.CreateElement("TypeContrat", mainNamespace)

                currentElement4.InnerText = type_contrat_AMC

                root.AppendChild(currentElement4)

                auMoinsUnChampRenseigne = True
            End If
        End If

        ' Returns Nothing when no field is filled, and the caller then leaves the element out.
        ' TypeContrat is counted even in the special case.
        If auMoinsUnChampRenseigne = False Then

            createOrganismeComplementaire = Nothing

        Else

            createOrganismeComplementaire = root

        End If

    End Function

    ''' <summary>
    ''' Builds the Facture element from the group values, the rsfse row and the batch fields. It
    ''' must run after lireFacture and after the batch numbers and dates are loaded.
    ''' </summary>
    Private Function createFacture(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim currentElement4 As Xml.XmlElement

        Dim currentElement5 As Xml.XmlElement

        Dim currentElement6 As Xml.XmlElement

        Dim currentElement7 As Xml.XmlElement

        Dim noDre As Integer

        Dim noFse2 As Integer

        Dim dateFact As Date

        root = document.CreateElement("Facture", mainNamespace)

        currentElement = document.CreateElement("NoFacture", mainNamespace)

        currentElement.InnerText = num_facturation

        root.AppendChild(currentElement)

        ' date_facturation arrives as yyyymmdd and is converted to Date through dd/mm/yyyy text,
        ' so this relies on a day-first current culture. A value shorter than 8 characters yields
        ' "", which cannot convert to Date.
        dateFact = getDateText_DD_MM_YYYY_FromXMLDate(date_facturation)

        currentElement2 = document.CreateElement("Date", mainNamespace)

        ' For example, date_facturation "20170305" becomes "05/03/2017", converts to 5 March 2017,
        ' and is written as "201703050000".
        currentElement2.InnerText = dateFact.ToString("yyyyMMdd0000")

        root.AppendChild(currentElement2)

        ' Both links are read from the invoice row in rsfse, the record found from the caller's
        ' number, not from the DRE row.
        noDre = zerosinull(rsfse.Fields("sdes_no_dre_associee"))

        noFse2 = zerosinull(rsfse.Fields("sdes_no_fse_associee"))

        ' The E marker is written when the record has either an associated DRE or an associated
        ' FSE.
        If noDre > 0 Or noFse2 > 0 Then

            currentElement3 = document.CreateElement("TopEclatementPS", mainNamespace)

            currentElement3.InnerText = "E"

            root.AppendChild(currentElement3)

        End If

        ' ENV_ARL_NO_LOT of the invoice batch. An empty value skips both NoLotFSE and
        ' DateCreationLotFSE.
        If noLotFse.Length > 0 Then

            currentElement4 = document.CreateElement("NoLotFSE", mainNamespace)

            currentElement4.InnerText = noLotFse

            root.AppendChild(currentElement4)

        End If

        ' Both DRE elements depend on a non-empty DRE batch and on the special case being off. The
        ' number and its creation date always appear together or not at all.
        If noLotDre.Length > 0 And casSpecialAvantRapportsAmcDisponible = False Then

            currentElement5 = document.CreateElement("NoLotDRE", mainNamespace)

            currentElement5.InnerText = noLotDre

            root.AppendChild(currentElement5)

        End If

        If noLotFse.Length > 0 Then

            Dim dateLotFse2 As Date

            ' dateLotFse is parsed with fr-FR, so it must be day-first text.
            dateLotFse2 = Date.Parse(dateLotFse, frLang)

            currentElement6 = document.CreateElement("DateCreationLotFSE", mainNamespace)

            currentElement6.InnerText = dateLotFse2.ToString("yyyyMMdd0000")

            root.AppendChild(currentElement6)

        End If

        If noLotDre.Length > 0 And casSpecialAvantRapportsAmcDisponible = False Then

            Dim dateLotDre2 As Date

            ' Same fr-FR parsing as the FSE batch date, applied to the DRE batch send date.
            dateLotDre2 = Date.Parse(dateLotDre, frLang)

            currentElement7 = document.CreateElement("DateCreationLotDRE", mainNamespace)

            currentElement7.InnerText = dateLotDre2.ToString("yyyyMMdd0000")

            root.AppendChild(currentElement7)

        End If

        createFacture = root

    End Function

    ''' <summary>
    ''' Writes the insured's NIR number and key taken from group 1130. Both are written even when
    ''' they are empty.
    ''' </summary>
    Private Function createAssure(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        root = document.CreateElement("Assure", mainNamespace)

        currentElement = document.CreateElement("NIR", mainNamespace)

        currentElement2 = document.CreateElement("Num", mainNamespace)

        currentElement2.InnerText = immatriculation_assure

        currentElement.AppendChild(currentElement2)

        currentElement3 = document.CreateElement("Cle", mainNamespace)

        currentElement3.InnerText = cle_immatriculation_assure

        currentElement.AppendChild(currentElement3)

        root.AppendChild(currentElement)

        createAssure = root

    End Function

    ''' <summary>
    ''' Names come from the invoice row in rsfse and are trimmed. Identity and birth data come from
    ''' groups 1130 and 1160 read by lireFacture.
    ''' </summary>
    Private Function createBeneficiaireSoins(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        root = document.CreateElement("BeneficiaireSoins", mainNamespace)

        currentElement = document.CreateElement("NomUsage", mainNamespace)

        currentElement.InnerText = Trim(videsinull(rsfse.Fields("sdes_nompatient")))

        root.AppendChild(currentElement)

        currentElement2 = document.CreateElement("Prenom", mainNamespace)

        currentElement2.InnerText = Trim(videsinull(rsfse.Fields("sdes_prenompatient")))

        root.AppendChild(currentElement2)

        If immatriculation_beneficiaire IsNot Nothing Then

            If immatriculation_beneficiaire.Length > 0 Then

                Dim currentElement3 As Xml.XmlElement = document.CreateElement("NIRIndividuel", mainNamespace)

                Dim currentElement4 As Xml.XmlElement = document.CreateElement("Num", mainNamespace)

                currentElement4.InnerText = immatriculation_beneficiaire

                currentElement3.AppendChild(currentElement4)

                Dim currentElement5 As Xml.XmlElement = document.CreateElement("Cle", mainNamespace)

                currentElement5.InnerText = cle_immatriculation_beneficiaire

                currentElement3.AppendChild(currentElement5)

                root.AppendChild(currentElement3)

            End If

        End If

        Dim currentElement6 As Xml.XmlElement = document.CreateElement("DateNaissance", mainNamespace)

        ' Keeps the first eight characters in order and appends "0000". For example, "20010915"
        ' gives "200109150000".
        currentElement6.InnerText = Mid(date_naissance_beneficiaire, 1, 4) + Mid(date_naissance_beneficiaire, 5, 2) + Mid(date_naissance_beneficiaire, 7, 2) + "0000"

        root.AppendChild(currentElement6)

        Dim currentElement7 As Xml.XmlElement = document.CreateElement("RangNaissance", mainNamespace)

        ' Birth rank is written as read from group 1130, with no padding or check.
        currentElement7.InnerText = rang_naissance_beneficiaire

        root.AppendChild(currentElement7)

        createBeneficiaireSoins = root

    End Function

    ''' <summary>
    ''' Fills LogicielPS with the editor and application names, the running assembly version and the
    ''' approval number.
    ''' </summary>
    Private Function createLogicielPS(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim currentElement4 As Xml.XmlElement

        Dim versionStr As String

        root = document.CreateElement("LogicielPS", mainNamespace)

        currentElement = document.CreateElement("NomEditeur", mainNamespace)

        currentElement.InnerText = nomEditeur

        root.AppendChild(currentElement)

        currentElement2 = document.CreateElement("NomLogiciel", mainNamespace)

        currentElement2.InnerText = nomApplication

        root.AppendChild(currentElement2)

        currentElement3 = document.CreateElement("VersionLogiciel", mainNamespace)

        ' Major and minor are each padded to two digits. For example, version 3.7 gives "03.07",
        ' and build and revision are dropped.
        versionStr = My.Application.Info.Version.Major.ToString.PadLeft(2, "0"c) + "." + My.Application.Info.Version.Minor.ToString.PadLeft(2, "0"c)

        currentElement3.InnerText = versionStr

        root.AppendChild(currentElement3)

        currentElement4 = document.CreateElement("NoAgrementLogiciel", mainNamespace)

        currentElement4.InnerText = noAgrement

        root.AppendChild(currentElement4)

        createLogicielPS = root

    End Function

    ''' <summary>
    ''' Writes the amounts the PS asked for, using the text values from group 1910 unchanged. For
    ''' example, RO "7000" and RC "0" write MontantRO "7000" and no MontantRC.
    ''' </summary>
    Private Function createMontantsPSDemandes(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim currentElement4 As Xml.XmlElement

        root = document.CreateElement("MontantsPSDemandes", mainNamespace)

        ' Convert.ToInt32 raises an error if the amount is blank or not an integer.
        If Convert.ToInt32(montant_RO_demande) > 0 Then

            currentElement = document.CreateElement("MontantRO", mainNamespace)

            currentElement.InnerText = montant_RO_demande

            root.AppendChild(currentElement)

        End If

        ' Both conversions run on every call, so a blank RC amount raises an error here even in
        ' the special case.
        If Convert.ToInt32(montant_RC_demande) > 0 And casSpecialAvantRapportsAmcDisponible = False Then

            currentElement2 = document.CreateElement("MontantRC", mainNamespace)

            currentElement2.InnerText = montant_RC_demande

            root.AppendChild(currentElement2)

        End If

        If casSpecialAvantRapportsAmcDisponible = False Then

            currentElement3 = document.CreateElement("MontantAssure", mainNamespace)

            currentElement3.InnerText = montant_part_assure

            root.AppendChild(currentElement3)

        End If

        ' MontantGlobal is written in every case, even when all other amounts are left out.
        currentElement4 = document.CreateElement("MontantGlobal", mainNamespace)

        currentElement4.InnerText = montant_global

        root.AppendChild(currentElement4)

        createMontantsPSDemandes = root

    End Function

    ''' <summary>
    ''' Builds the Facture of one RSP from the current rsRetour row. Unlike createFacture, its dates
    ''' use the short ddMMyy form.
    ''' </summary>
    Private Function createFactureRSP(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim currentElement4 As Xml.XmlElement

        Dim currentElement5 As Xml.XmlElement

        root = document.CreateElement("Facture", mainNamespace)

        currentElement = document.CreateElement("NoFacture", mainNamespace)

        ' fsecreation is the column createRSPs filters on, so this is the same number as noFseRsp,
        ' turned into text.
        currentElement.InnerText = rsRetour.Fields("fsecreation").Value

        ' Padded to nine digits. For example, 1234 becomes "000001234".
        currentElement.InnerText = currentElement.InnerText.PadLeft(9, "0"c)

        root.AppendChild(currentElement)

        Dim dateFacturationText As String

        dateFacturationText = videsinull(rsRetour.Fields("datefacturation"))

        If dateFacturationText.Length > 0 Then

            Dim dateFacturation As DateTime

            dateFacturation = DateTime.Parse(dateFacturationText, frLang)

            currentElement2 = document.CreateElement("DateFacture", mainNamespace)

            ' The return section uses ddMMyy, unlike the yyyyMMdd0000 used elsewhere. For example,
            ' 05/03/2017 gives "050317". Stored dates must be day-first, since they are parsed
            ' with fr-FR.
            currentElement2.InnerText = dateFacturation.ToString("ddMMyy")

            root.AppendChild(currentElement2)

        End If

        currentElement3 = document.CreateElement("TypeFacture", mainNamespace)

        ' TypeFacture and NoLotFacture are written even when the stored value is empty.
        currentElement3.InnerText = videsinull(rsRetour.Fields("typefacturePS"))

        root.AppendChild(currentElement3)

        currentElement4 = document.CreateElement("NoLotFacture", mainNamespace)

        currentElement4.InnerText = videsinull(rsRetour.Fields("lot"))

        root.AppendChild(currentElement4)

        Dim dateCreationLot As String

        dateCreationLot = videsinull(rsRetour.Fields("datecreationlot"))

        If dateCreationLot.Length > 0 Then

            Dim dateCreationLot2 As Date

            dateCreationLot2 = Date.Parse(dateCreationLot, frLang)

            currentElement5 = document.CreateElement("DateCreationLot", mainNamespace)

            currentElement5.InnerText = dateCreationLot2.ToString("ddMMyy")

            root.AppendChild(currentElement5)

        End If

        createFactureRSP = root

    End Function

    ''' <summary>
    ''' Builds BeneficiaireSoins from the current return row rather than from the stored invoice
    ''' groups.
    ''' </summary>
    Private Function createBeneficiaireSoinsRSP(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement7 As Xml.XmlElement

        Dim currentElement8 As Xml.XmlElement

        root = document.CreateElement("BeneficiaireSoins", mainNamespace)

        currentElement = document.CreateElement("NomUsage", mainNamespace)

        currentElement.InnerText = Trim(videsinull(rsRetour.Fields("nompatient")))

        root.AppendChild(currentElement)

        currentElement2 = document.CreateElement("Prenom", mainNamespace)

        currentElement2.InnerText = Trim(videsinull(rsRetour.Fields("prenompatient")))

        root.AppendChild(currentElement2)

        Dim nir As String

        nir = Trim(videsinull(rsRetour.Fields("NIRindiv")))

        If nir.Length > 0 Then

            Dim currentElement3 As Xml.XmlElement = document.CreateElement("NIRIndividuel", mainNamespace)

            Dim currentElement4 As Xml.XmlElement = document.CreateElement("Num", mainNamespace)

            currentElement4.InnerText = nir

            currentElement3.AppendChild(currentElement4)

            Dim currentElement5 As Xml.XmlElement = document.CreateElement("Cle", mainNamespace)

            currentElement5.InnerText = Trim(videsinull(rsRetour.Fields("cleNIRindiv")))

            currentElement3.AppendChild(currentElement5)

            root.AppendChild(currentElement3)

        End If

        Dim currentElement6 As Xml.XmlElement = document.CreateElement("DateNaissance", mainNamespace)

        Dim dateNaissance As String = Trim(videsinull(rsRetour.Fields("bendnaiss")))

        ' The birth date is copied as stored after trimming, with no reformatting, unlike
        ' createBeneficiaireSoins, which appends "0000".
        currentElement6.InnerText = dateNaissance

        root.AppendChild(currentElement6)

        currentElement7 = document.CreateElement("RangNaissance", mainNamespace)

        currentElement7.InnerText = Trim(videsinull(rsRetour.Fields("benrnaiss")))

        root.AppendChild(currentElement7)

        createBeneficiaireSoinsRSP = root

    End Function

    ''' <summary>
    ''' Builds Assure from the current return row. The two names and the NIR are added only when
    ''' non-blank after trimming, and Prenom is always written, even when empty.
    ''' </summary>
    Private Function createAssureRSP(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim nomPatronymique As String

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim nomUsageAssure As String

        Dim nir As String

        root = document.CreateElement("Assure", mainNamespace)

        nomPatronymique = Trim(videsinull(rsRetour.Fields("nomass")))

        If nomPatronymique.Length > 0 Then

            currentElement = document.CreateElement("NomPatronymique", mainNamespace)

            currentElement.InnerText = nomPatronymique

            root.AppendChild(currentElement)

        End If

        nomUsageAssure = Trim(videsinull(rsRetour.Fields("nomusageass")))

        If nomUsageAssure.Length > 0 Then

            currentElement2 = document.CreateElement("NomUsage", mainNamespace)

            currentElement2.InnerText = nomUsageAssure

            root.AppendChild(currentElement2)

        End If

        currentElement3 = document.CreateElement("Prenom", mainNamespace)

        currentElement3.InnerText = Trim(videsinull(rsRetour.Fields("prenomass")))

        root.AppendChild(currentElement3)

        nir = Trim(videsinull(rsRetour.Fields("immatass")))

        If nir.Length > 0 Then

            Dim currentElement4 As Xml.XmlElement = document.CreateElement("NIR", mainNamespace)

            Dim currentElement5 As Xml.XmlElement = document.CreateElement("Num", mainNamespace)

            currentElement5.InnerText = nir

            currentElement4.AppendChild(currentElement5)

            Dim currentElement6 As Xml.XmlElement = document.CreateElement("Cle", mainNamespace)

            currentElement6.InnerText = Trim(videsinull(rsRetour.Fields("cleimmatass")))

            currentElement4.AppendChild(currentElement6)

            root.AppendChild(currentElement4)

        End If

        createAssureRSP = root

    End Function

    ''' <summary>
    ''' Writes the paid RO, RC and global amounts of the current return row as eight-digit cents
    ''' with a P or N sign suffix. The signed global is returned through montantTotalPaye.
    ''' </summary>
    Private Function createMontantsPayesRSP(ByRef document As Xml.XmlDocument, ByRef montantTotalPaye As Integer) As Xml.XmlElement

        Dim root As Xml.XmlElement

        ' This local hides the class field of the same name, so this function never changes the
        ' field.
        Dim partAmo As Boolean

        Dim montantRO As Integer

        Dim currentElement As Xml.XmlElement

        Dim montantRC As Integer

        Dim currentElement2 As Xml.XmlElement

        Dim montantGlobal As Integer

        Dim currentElement3 As Xml.XmlElement

        Dim typeFacturePS As String

        root = document.CreateElement("MontantsPayes", mainNamespace)

        typeFacturePS = videsinull(rsRetour.Fields("typefacturePS"))

        ' Same rule as in createRSPs: type "D" marks the complementary part and anything else the
        ' AMO part, but it is kept local here.
        partAmo = True

        If typeFacturePS = "D" Then
            partAmo = False
        End If

        ' montantact is text in currency units and is converted to whole cents. For example, 12,50
        ' gives 1250, written as "00001250P". A value of -3 gives 300 with suffix "N".
        montantRO = (Trim(videsinull(rsRetour.Fields("montantact"))) * 100)

        ' MontantRO is written when it is nonzero, when the row is the AMO part, or under gestion
        ' unique.
        If Math.Abs(montantRO) > 0 Or partAmo Or gestion_unique Then

            currentElement = document.CreateElement("MontantRO", mainNamespace)

            ' Assigning the Integer converts it to decimal text before the padding to eight
            ' characters.
            currentElement.InnerText = Math.Abs(montantRO)

            currentElement.InnerText = currentElement.InnerText.PadLeft(8, "0"c)

            If montantRO >= 0 Then
                currentElement.InnerText = currentElement.InnerText + "P"
            Else
                currentElement.InnerText = currentElement.InnerText + "N"
            End If

            root.AppendChild(currentElement)

        End If

        ' Reads the complementary amount from the current row of rsRetourComplementaire. Outside
        ' gestion unique that is the same row as rsRetour; under gestion unique it is that
        ' recordset's first row.
        montantRC = (Trim(videsinull(rsRetourComplementaire.Fields("mtcomp"))) * 100)

        ' MontantRC follows the same rule for the complementary part, but is never written in the
        ' special case.
        If (Math.Abs(montantRC) > 0 Or partAmo = False Or gestion_unique) And casSpecialAvantRapportsAmcDisponible = False Then

            currentElement2 = document.CreateElement("MontantRC", mainNamespace)

            currentElement2.InnerText = Math.Abs(montantRC)

            currentElement2.InnerText = currentElement2.InnerText.PadLeft(8, "0"c)

            If montantRC >= 0 Then
                currentElement2.InnerText = currentElement2.InnerText + "P"
            Else
                currentElement2.InnerText = currentElement2.InnerText + "N"
            End If

            root.AppendChild(currentElement2)

        End If

        ' The signed sum is formatted the same way. For example, 1250 + (-300) = 950 gives
        ' "00000950P".
        montantGlobal = montantRO + montantRC

        ' In the special case MontantGlobal is left out, yet the sum is still returned to the
        ' caller.
        If casSpecialAvantRapportsAmcDisponible = False Then

            currentElement3 = document.CreateElement("MontantGlobal", mainNamespace)

            currentElement3.InnerText = Convert.ToString(Math.Abs(montantGlobal))

            currentElement3.InnerText = currentElement3.InnerText.PadLeft(8, "0"c)

            If montantGlobal >= 0 Then

                currentElement3.InnerText = currentElement3.InnerText + "P"

            Else

                currentElement3.InnerText = currentElement3.InnerText + "N"

            End If

            root.AppendChild(currentElement3)

        End If

        montantTotalPaye = montantGlobal

        createMontantsPayesRSP = root

    End Function

    ''' <summary>
    ''' Builds VirementBancaire from the current return row. The label, accounting date and paying
    ''' organism are each written only when present.
    ''' </summary>
    Private Function createVirementBancaireRSP(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim libelleVir As String

        Dim currentElement As Xml.XmlElement

        Dim dateComptable As String

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        root = document.CreateElement("VirementBancaire", mainNamespace)

        libelleVir = ""

        ' For type "F" the label comes from libellevir2 alone and the payer from libellevir1.
        ' Other types concatenate both label fields and take the payer from payeur.
        If videsinull(rsRetour.Fields("typefacturePS")) = "F" Then
            libelleVir = videsinull(rsRetour.Fields("libellevir2"))
        Else
            libelleVir = videsinull(rsRetour.Fields("libellevir1")) + videsinull(rsRetour.Fields("libellevir2"))
        End If

        If libelleVir.Length > 0 Then

            currentElement = document.CreateElement("LibelleVirement", mainNamespace)

            currentElement.InnerText = libelleVir

            root.AppendChild(currentElement)

        End If

        dateComptable = Trim(videsinull(rsRetour.Fields("datecomptable")))

        If dateComptable.Length > 0 Then

            Dim dateComptable2 As Date

            ' Accounting date parsed day-first and written as ddMMyy. For example, 05/03/2017
            ' gives "050317".
            dateComptable2 = Date.Parse(dateComptable, frLang)

            currentElement2 = document.CreateElement("DateJourneeComptable", mainNamespace)

            currentElement2.InnerText = dateComptable2.ToString("ddMMyy")

            root.AppendChild(currentElement2)

        End If

        Dim orgPayeur As String

        orgPayeur = ""

        If videsinull(rsRetour.Fields("typefacturePS")) = "F" Then
            orgPayeur = videsinull(rsRetour.Fields("libellevir1"))
        Else
            orgPayeur = Trim(videsinull(rsRetour.Fields("payeur")))
        End If

        If orgPayeur.Length > 0 Then

            currentElement3 = document.CreateElement("OrganismePayeur", mainNamespace)

            currentElement3.InnerText = orgPayeur

            root.AppendChild(currentElement3)

        End If

        createVirementBancaireRSP = root

    End Function

    ''' <summary>
    ''' Appends one Rejet to Rejets for each error row from the current position of rsErr to its
    ''' end, which leaves rsErr at EOF. The caller closes it.
    ''' </summary>
    Private Sub createRejetsRSP(ByRef document As Xml.XmlDocument, ByRef Rejets As Xml.XmlElement, ByRef rsErr As DAO.Recordset)

        Dim descErreur() As String

        Dim codeErreur As String

        Dim libErreur As String

        Dim niveauErreur As String

        Dim dateActeText As String

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim currentElement5 As Xml.XmlElement

        Dim detailRejet As Xml.XmlElement

        Dim natureRejet As Xml.XmlElement

        Dim currentElement8 As Xml.XmlElement


        Dim noExec As String

        Dim noExecutantElement As Xml.XmlElement

        While rsErr.EOF = False

            ' ERSP_LIBELLE is split on "#" into code, label and level. With fewer than three parts
            ' all three stay empty, but a Rejet is still written.
            descErreur = Split(rsErr.Fields("ERSP_LIBELLE").Value, "#")

            ' The four values are reset for every row so that a short libellé cannot inherit parts
            ' from the previous row.
            codeErreur = ""

            libErreur = ""

            niveauErreur = ""

            dateActeText = ""

            If descErreur.Length >= 3 Then

                codeErreur = descErreur(0)

                libErreur = descErreur(1)

                niveauErreur = descErreur(2)

                ' AndAlso keeps descErreur(4) from being read unless at least five parts exist.
                If niveauErreur = "L" AndAlso descErreur.Length >= 5 Then

                    ' For level "L" the care date is the fifth part, from its tenth character
                    ' onward.
                    dateActeText = Mid(descErreur(4), 10)

                End If

            End If

            Dim rejet As Xml.XmlElement = document.CreateElement("Rejet", mainNamespace)

            Dim currentElement As Xml.XmlElement = document.CreateElement("PartConcernee", mainNamespace)

            ' partAmo in the test below is the class field, which createRSPs set for the return
            ' row being processed. Both amounts are text converted to Double and are the same on
            ' every error row of that return.
            Dim montantRO As Double = Trim(videsinull(rsRetour.Fields("montantact")))

            Dim montantRC As Double = Trim(videsinull(rsRetourComplementaire.Fields("basecomp")))

            ' Marked "C" only when the RO amount is zero or gestion unique applies, the
            ' complementary base is positive, and the current row is not the AMO part. Otherwise
            ' the value is "O".
            If (montantRO = 0 Or gestion_unique) And montantRC > 0 And partAmo = False Then

                currentElement.InnerText = "C"

            Else

                currentElement.InnerText = "O"

            End If

            rejet.AppendChild(currentElement)

            currentElement2 = document.CreateElement("CodeRejet", mainNamespace)

            currentElement2.InnerText = codeErreur

            rejet.AppendChild(currentElement2)

            currentElement3 = document.CreateElement("LibelleRejet", mainNamespace)

            currentElement3.InnerText = libErreur

            rejet.AppendChild(currentElement3)

            currentElement5 = document.CreateElement("NiveauRejet", mainNamespace)

            currentElement5.InnerText = niveauErreur

            rejet.AppendChild(currentElement5)

            ' Level "L" errors get a detail block whose NaturePrestation holds the level letter
            ' itself.
            If niveauErreur = "L" Then

                detailRejet = document.CreateElement("DetailPrestationRejetee", mainNamespace)

                natureRejet = document.CreateElement("NaturePrestation", mainNamespace)

                natureRejet.InnerText = niveauErreur

                detailRejet.AppendChild(natureRejet)

                If dateActeText.Length > 0 Then

                    currentElement8 = document.CreateElement("DateSoins", mainNamespace)

                    currentElement8.InnerText = dateActeText

                    detailRejet.AppendChild(currentElement8)

                End If

                ' The executant number is the last nine characters of the return's recipient.
                noExec = Strings.Right(rsRetour.Fields("destinataire").Value, 9)

                noExecutantElement = document.CreateElement("NoExecutant", mainNamespace)

                noExecutantElement.InnerText = noExec

                detailRejet.AppendChild(noExecutantElement)

                rejet.AppendChild(detailRejet)

            End If

            Rejets.AppendChild(rejet)

            ' Advancing is the only exit from the loop, which ends when the last error row has
            ' been handled.
            rsErr.MoveNext()

        End While

    End Sub

    ''' <summary>
    ''' Builds ListeRSP from the payment returns of noFseRsp. Each kept row produces an RSP element
    ''' with organism, invoice, beneficiary, insured and amounts. The transfer, comment and
    ''' rejection list follow from the error rows and the processing flags. Recordsets are opened
    ''' and closed inside this method.
    ''' </summary>
    Private Function createRSPs(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim strSql As String

        Dim ident As Integer

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        Dim currentElement4 As Xml.XmlElement

        Dim currentElement5 As Xml.XmlElement

        Dim currentElement7 As Xml.XmlElement

        Dim currentElement8 As Xml.XmlElement

        Dim typeFacturePS As String

        Dim verifMontantTotalPaye As Integer

        Dim rsErr As DAO.Recordset

        Dim retourTraiteOrg1 As String

        Dim retourTraiteOrg2 As String

        Dim typeRejet As typeRejetPourReclamation

        root = document.CreateElement("ListeRSP", mainNamespace)

        ' noFseRsp is an Integer, so concatenating it into the SQL needs no quoting.
        strSql = "select * from retourpaiements where fsecreation=" & noFseRsp

        rsRetour = bdd.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' A part still unpaid (en cours) may have no return row yet: the list of RSPs is then empty.
        If Not rsRetour.EOF Then ident = rsRetour.Fields("ident").Value

        ' Under gestion unique the complementary recordset holds the other return rows with the
        ' same fsecreation and a different ident. Otherwise it is the same recordset, so mtcomp,
        ' basecomp and retourtraite are read from the current row.
        If gestion_unique Then

            ' When there are no return rows, ident keeps its default 0 and the second query
            ' filters on ident<>0.
            rsRetourComplementaire = bdd.OpenRecordset(strSql & " and ident<>" & ident, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        Else

            rsRetourComplementaire = rsRetour

        End If

        ' Each iteration either skips the row or builds one RSP, and every path advances rsRetour
        ' or leaves the loop.
        While rsRetour.EOF = False

            ' This assigns the class field partAmo, not a local. After the loop it holds the value
            ' of the last row handled, and envoyerRapport later stores that value in
            ' ENV_TYPE_RAPPORT.
            partAmo = True

            typeFacturePS = videsinull(rsRetour.Fields("typefacturePS"))

            If typeFacturePS = "D" Then
                partAmo = False
            End If

            ' Rows whose typefacturePS is "D" are skipped under gestion unique or in the special
            ' case. Every other row produces one RSP element.
            If partAmo = False And (gestion_unique Or casSpecialAvantRapportsAmcDisponible) Then

                ' A skipped row builds nothing and opens no error recordset, so the next row is
                ' examined directly.
                rsRetour.MoveNext()

            Else

                currentElement = document.CreateElement("RSP", mainNamespace)

                currentElement2 = document.CreateElement("IdentifiantPS", mainNamespace)

                currentElement3 = document.CreateElement("NoPS", mainNamespace)

                ' NoPS holds the whole destinataire value, while createRejetsRSP keeps only its
                ' last nine characters.
                currentElement3.InnerText = rsRetour.Fields("destinataire").Value

                currentElement2.AppendChild(currentElement3)

                currentElement.AppendChild(currentElement2)

                ' AMO rows and gestion unique rows name the issuing organism. Complementary rows
                ' name the paying organism from payeur instead.
                If partAmo Or gestion_unique Then

                    Dim numOrganismeEmetteur As String = ""

                    ' Reading a column that does not exist raises an error. In that case the
                    ' issuer code is built from regime, caisse and centre instead.
                    Try
                        numOrganismeEmetteur = videsinull(rsRetour.Fields("numeroemetteur"))

                    Catch ex As Exception
                        numOrganismeEmetteur = videsinull(rsRetour.Fields("regimeemetteur")) + videsinull(rsRetour.Fields("caisseemetteur")) + videsinull(rsRetour.Fields("centreemetteur"))

                    End Try

                    If numOrganismeEmetteur <> "" Then

                        Dim currentElement19 As Xml.XmlElement = document.CreateElement("OrganismeAMO", mainNamespace)

                        Dim currentElement20 As Xml.XmlElement = document.CreateElement("CodeOrganisme", mainNamespace)

                        currentElement20.InnerText = numOrganismeEmetteur

                        currentElement19.AppendChild(currentElement20)

                        currentElement.AppendChild(currentElement19)

                    End If

                Else

                    ' The AMC code is the payeur value as stored, without trimming, and is omitted
                    ' when empty.
                    Dim numOrganismePayeur As String = videsinull(rsRetour.Fields("payeur"))

                    If numOrganismePayeur.Length > 0 Then

                        Dim currentElement21 As Xml.XmlElement = document.CreateElement("OrganismeAMC", mainNamespace)

                        Dim currentElement22 As Xml.XmlElement = document.CreateElement("CodeOrganisme", mainNamespace)

                        currentElement22.InnerText = numOrganismePayeur

                        currentElement21.AppendChild(currentElement22)

                        currentElement.AppendChild(currentElement21)

                    End If

                End If

                currentElement4 = createFactureRSP(document)

                currentElement.AppendChild(currentElement4)

                currentElement5 = createBeneficiaireSoinsRSP(document)

                currentElement.AppendChild(currentElement5)


                currentElement7 = createAssureRSP(document)

                currentElement.AppendChild(currentElement7)

                ' Reset before each call because it is passed by reference and receives the signed
                ' global of this row.
                verifMontantTotalPaye = 0

                currentElement8 = createMontantsPayesRSP(document, verifMontantTotalPaye)

                currentElement.AppendChild(currentElement8)

                ' Apostrophes in the batch number are doubled to keep the SQL literal intact.
                sqlstr = "select * from ERREURS_RSP where ERSP_NO_FSE=" & noFseRsp & " AND ERSP_NO_LOT_RSP='" & Replace(videsinull(rsRetour.Fields("lot")), "'", "''") & "'"

                ' Error rows are matched on the caller's invoice number and on this return's batch
                ' number, so each return sees only its own rejections.
                rsErr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

                ' Under gestion unique the second flag comes from the complementary recordset's
                ' first row; otherwise it stays empty and only the error rows decide the outcome.
                retourTraiteOrg1 = videsinull(rsRetour.Fields("retourtraite"))

                retourTraiteOrg2 = ""

                If gestion_unique Then
                    retourTraiteOrg2 = videsinull(rsRetourComplementaire.Fields("retourtraite"))
                End If

                ' Succes is the starting value, so an AMO return without error rows outside
                ' gestion unique is reported as paid.
                typeRejet = typeRejetPourReclamation.Succes

                If gestion_unique Then

                    ' The branches are tested in order. P/not-S gives Succes and not-P/S gives
                    ' AMO_et_AMC. P/S reaches the third branch and gives AMC. Any other pair, such
                    ' as not-P/not-S, gives AMO_ou_part_RSP.
                    If retourTraiteOrg1 = "P" And retourTraiteOrg2 <> "S" Then

                        typeRejet = typeRejetPourReclamation.Succes

                    ElseIf retourTraiteOrg1 <> "P" And retourTraiteOrg2 = "S" Then

                        typeRejet = typeRejetPourReclamation.AMO_et_AMC

                    ElseIf retourTraiteOrg1 = "P" Then

                        typeRejet = typeRejetPourReclamation.AMC

                    Else

                        typeRejet = typeRejetPourReclamation.AMO_ou_part_RSP

                    End If

                Else

                    ' Outside gestion unique, any error row for this batch turns the outcome into
                    ' a rejection.
                    If rsErr.EOF = False Then

                        typeRejet = typeRejetPourReclamation.AMO_ou_part_RSP

                    End If

                End If

                ' And binds tighter than Or. The transfer is written on Succes, or under gestion
                ' unique for any outcome except AMO_et_AMC.
                If typeRejet = typeRejetPourReclamation.Succes Or gestion_unique And typeRejet <> typeRejetPourReclamation.AMO_et_AMC Then

                    ' The transfer block sits after the amounts and before any comment or
                    ' rejection list inside the RSP.
                    Dim currentElement9 As Xml.XmlElement = createVirementBancaireRSP(document)

                    currentElement.AppendChild(currentElement9)

                End If

                ' The comment is taken from the first error row only.
                If rsErr.EOF = False And rsErr.BOF = False Then

                    Dim remarques As String

                    remarques = Trim(videsinull(rsErr.Fields("ERSP_REMARQUES")))

                    If remarques.Length > 0 Then

                        Dim currentElement18 As Xml.XmlElement = document.CreateElement("Commentaire", mainNamespace)

                        Dim currentElement19 As Xml.XmlElement = document.CreateElement("Commentaire", mainNamespace)

                        currentElement19.InnerText = remarques

                        currentElement18.AppendChild(currentElement19)

                        currentElement.AppendChild(currentElement18)

                    End If

                End If

                ' Only non-Succes outcomes get a ListeRejet. Under gestion unique the outcome
                ' comes from the retourtraite flags, so the list may have no Rejet children when
                ' no error rows exist.
                If typeRejet <> typeRejetPourReclamation.Succes Then

                    Dim currentElement13 As Xml.XmlElement = document.CreateElement("ListeRejet", mainNamespace)

                    Call createRejetsRSP(document, currentElement13, rsErr)

                    If currentElement13 IsNot Nothing Then

                        currentElement.AppendChild(currentElement13)

                    End If

                End If

                root.AppendChild(currentElement)

                ' The error recordset is closed per return row, after createRejetsRSP has consumed
                ' it.
                rsErr.Close()

                rsRetour.MoveNext()

                ' Under gestion unique only the first emitted RSP is kept.
                If gestion_unique Then

                    Exit While

                End If

            End If

        End While

        ' rsRetour is closed here. The complementary recordset is closed only under gestion
        ' unique, when it is a separate object.
        rsRetour.Close()

        If gestion_unique Then
            rsRetourComplementaire.Close()
        End If

        createRSPs = root

    End Function

    Private Function createCriteresRoutage(ByRef document As Xml.XmlDocument) As Xml.XmlElement

        Dim root As Xml.XmlElement

        Dim currentElement As Xml.XmlElement

        Dim currentElement2 As Xml.XmlElement

        Dim currentElement3 As Xml.XmlElement

        root = document.CreateElement("ListeCritereRoutage", mainNamespace)

        For i As Integer = 1 To 0

            currentElement = document.CreateElement("CritereRoutage", mainNamespace)

            currentElement2 = document.CreateElement("Type", mainNamespace)

            currentElement2.InnerText = ""

            currentElement.AppendChild(currentElement2)

            currentElement3 = document.CreateElement("Valeur", mainNamespace)

            currentElement3.InnerText = ""

            currentElement.AppendChild(currentElement3)

            root.AppendChild(currentElement)

        Next

        createCriteresRoutage = root

    End Function

    ''' <summary>
    ''' Walks every stored group of the invoice in sfse_code order. A later group of the same type
    ''' overwrites the values of an earlier one.
    ''' </summary>
    Private Sub lireFacture(ByRef rs As DAO.Recordset)

        Dim vSV As New GroupeSV

        ' MoveFirst requires at least one row, as it does in estGestionUnique.
        rs.MoveFirst()

        While rs.EOF = False

            ' Each stored block is loaded into the same GroupeSV, and TypeDeGroupe selects the
            ' branch. Group types not listed are ignored.
            vSV.Buffer = rs.Fields("SFSE_SSVBLOC").Value

            Select Case vSV.TypeDeGroupe

                Case 1110

                    num_facturation = vSV(0)

                    date_facturation = vSV(2)

                Case 1120

                    ' Fields 0 and 1 are joined with &, which keeps them as text. For example,
                    ' "12" and "3456789" give "123456789".
                    num_ps = vSV(0) & vSV(1)

                    id_ps = vSV(12) & vSV(13)

                    specialite_ps = vSV(5)

                Case 1130

                    immatriculation_assure = vSV(1)

                    cle_immatriculation_assure = vSV(2)

                    date_naissance_beneficiaire = vSV(3)

                    rang_naissance_beneficiaire = vSV(4)

                Case 1160

                    immatriculation_beneficiaire = vSV(0)

                    cle_immatriculation_beneficiaire = vSV(1)

                Case 1310

                    organismeAMO = vSV(0) & vSV(1) & vSV(2)

                Case 1321

                    type_contrat_AMC = vSV(0)

                    organismeAMC = vSV(1)

                    ' gestion unique is set when group 1321 field 7 is "RO", or when group 1410
                    ' field 0 is 3 or 4. estGestionUnique applies the same rule and must stay in
                    ' step.
                    If vSV(7) = "RO" Then

                        gestion_unique = True

                    End If

                Case 1330

                    operateurAMC = vSV(0)

                    contexteAMC = vSV(1)

                Case 1410

                    ' The field is compared with the numbers 3 and 4, so VB converts its text to a
                    ' number for the test.
                    If vSV(0) = 3 Or vSV(0) = 4 Then

                        gestion_unique = True

                    End If

                Case 1910

                    montant_global = vSV(1)

                    montant_RO_demande = vSV(2)

                    montant_RC_demande = vSV(4)

                    ' VB converts the text amounts to numbers, subtracts them, and stores the
                    ' result back as text. For example, 10000 - 7000 - 2000 gives "1000".
                    montant_part_assure = montant_global - montant_RO_demande - montant_RC_demande

            End Select

            rs.MoveNext()


        End While

    End Sub

    ''' <summary>
    ''' Returns True on the first matching group, and False only after all groups have been read.
    ''' </summary>
    Overloads Shared Function estGestionUnique(ByVal noFse As Integer) As Boolean

        Dim rs As DAO.Recordset

        Dim vsv As New GroupeSV

        ' Same query as genererRapportDeReclamation uses for lireFacture, so both see the same
        ' unsigned groups in the same order.
        Dim strSql As String = "select * from stockage_FSE where SFSE_CODE_STOCK = " & noFse & " and SFSE_SIGNEE = false order by sfse_code"

        rs = bdd.OpenRecordset(strSql, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        rs.MoveFirst()

        While rs.EOF = False

            vsv.Buffer = rs.Fields("SFSE_SSVBLOC").Value

            If vsv.TypeDeGroupe = 1321 Then

                If vsv(7) = "RO" Then

                    rs.Close()

                    estGestionUnique = True

                    Exit Function

                End If

            End If

            If vsv.TypeDeGroupe = 1410 Then

                If vsv(0) = 3 Or vsv(0) = 4 Then

                    rs.Close()

                    estGestionUnique = True

                    Exit Function

                End If

            End If

            rs.MoveNext()

        End While

        rs.Close()

        estGestionUnique = False

    End Function

    ''' <summary>
    ''' Runs one complete report: it resolves the invoice and any DRE, loads batch numbers and
    ''' dates, and reads the stored groups. It then decides the special case, builds every element
    ''' in a fixed order, saves a copy and sends it. Each lookup failure shows a message, closes
    ''' what it opened and stops before any XML is built.
    ''' </summary>
    Overloads Sub genererRapportDeReclamation()

        ' Both flags are reset because lireFacture and the check below only ever set them to True.
        casSpecialAvantRapportsAmcDisponible = False

        gestion_unique = False

        ' Keeps the number the caller supplied. noFse may be remapped below, but noFseRsp is the
        ' key used for retourpaiements, ERREURS_RSP and the ENVOI_RR row.
        noFseRsp = noFse

        ' Values below 1000000 are taken as a stored code. Larger values are looked up by
        ' SDES_NO_FACT_TLA, and noFse becomes that record's sdes_code.
        If noFse < 1000000 Then
            rsfse = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & noFse & "", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Else
            rsfse = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_FACT_TLA = " & noFse & "")
            If Not rsfse.EOF Then
                ' For example, a caller number 1234567 found with sdes_code 812 makes noFse 812,
                ' while noFseRsp stays 1234567.
                noFse = rsfse.Fields("sdes_code").Value
            Else
                MessageBox.Show("Impossible d'envoyer le Rapport de Réclamation : la feuille de soin " & noFse & " n'a pas été trouvée dans la base de données")
                rsfse.Close()
                Exit Sub
            End If
        End If

        ' Cleared so the later IsNot Nothing test reflects only whether this run found a DRE.
        rsdre = Nothing

        ' When a DRE is associated, the record pointing back to this one is loaded. noFse switches
        ' to its code, so the stockage_FSE groups read by lireFacture are those of the DRE.
        If rsfse.Fields("SDES_NO_DRE_ASSOCIEE").Value <> 0 Then

            ' Finds the record whose SDES_NO_FSE_ASSOCIEE points back to the invoice code
            ' currently held in noFse.
            rsdre = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_FSE_ASSOCIEE = " & noFse & "", DAO.RecordsetTypeEnum.dbOpenSnapshot)

            If Not rsdre.EOF Then
                noFse = rsdre.Fields("sdes_code").Value
            End If

            ' The lookup for the DRE failed, so noFse is still the code used in the search.
            If rsdre.EOF Then
                MessageBox.Show("Impossible d'envoyer le Rapport de Réclamation : la dre associée à la feuille de soin " & noFse & " n'a pas été trouvée dans la base de données")
                rsdre.Close()
                rsfse.Close()
                Exit Sub
            End If

        End If

        Dim noLotDeLaFeuilleDeSoin As Integer

        Dim LotFSE As DAO.Recordset

        Dim noLotDeLadre As Integer

        ' The invoice batch always comes from the invoice row in rsfse, even when the groups are
        ' later read from the DRE.
        noLotDeLaFeuilleDeSoin = rsfse.Fields("sdes_no_lot").Value

        noLotDeLadre = 0

        If rsdre IsNot Nothing Then
            noLotDeLadre = rsdre.Fields("sdes_no_lot").Value
            rsdre.Close()
        End If

        noAgrement = "NO_AGREMENT_PLACEHOLDER"

        ' No recordset type is given here, so DAO's default type for the query is used.
        LotFSE = bdd.OpenRecordset("select * from ENVOI_LOT where ENV_CODE = " & noLotDeLaFeuilleDeSoin & "")

        If LotFSE.EOF Then
            MessageBox.Show("Impossible d'envoyer le Rapport de Réclamation : le lot " & noLotDeLaFeuilleDeSoin & " n'a pas été trouvée dans la base de données")
            LotFSE.Close()
            rsfse.Close()
            Exit Sub
        End If

        ' The send date is stored into a String field, and createFacture later parses it with the
        ' fr-FR culture.
        noLotFse = LotFSE.Fields("ENV_ARL_NO_LOT").Value

        dateLotFse = LotFSE.Fields("ENV_DATE_ENVOI").Value

        If noLotDeLadre > 0 Then

            Dim LotDRE As DAO.Recordset

            LotDRE = bdd.OpenRecordset("select * from ENVOI_LOT where ENV_CODE = " & noLotDeLadre & "")

            ' The DRE batch number comes from ENV_ARL_NO_LOT_DRE, not ENV_ARL_NO_LOT.
            noLotDre = LotDRE.Fields("ENV_ARL_NO_LOT_DRE").Value

            dateLotDre = LotDRE.Fields("ENV_DATE_ENVOI").Value

            LotDRE.Close()

        Else

            noLotDre = ""

            dateLotDre = ""

        End If

        Dim rs As DAO.Recordset

        ' noFse is the DRE's code at this point when a DRE was found, so its groups fill the
        ' report fields.
        rs = bdd.OpenRecordset("select * from stockage_FSE where SFSE_CODE_STOCK = " & noFse & " and SFSE_SIGNEE = false order by sfse_code", DAO.RecordsetTypeEnum.dbOpenSnapshot)

        Call lireFacture(rs)

        rs.Close()

        ' Evaluated only after lireFacture, which is where gestion_unique gets set. When true, the
        ' builders leave out the AMC organism fields, the DRE batch, the RC amounts, the assured
        ' part and the paid global.
        If rapportDeReclamationAmcDisponible() = False And partAmo = True And gestion_unique = False Then
            casSpecialAvantRapportsAmcDisponible = True
        End If

        Dim document As New Xml.XmlDocument

        ' The declaration names UTF-8, matching the text envoyerRapport writes again at the start
        ' of the outgoing stream.
        Dim declaration As Xml.XmlDeclaration = document.CreateXmlDeclaration("1.0", "UTF-8", Nothing)

        document.AppendChild(declaration)

        Dim root As Xml.XmlElement = document.CreateElement("RapportReclamation", mainNamespace)

        ' The XML elements are appended below in the order the report expects. Reordering these
        ' calls changes the document.
        root.SetAttribute("version", "1.0.2")

        ' Built before createRSPs is called, because createRSPs writes the class field partAmo for
        ' each return row. The description must see the value the caller set.
        Dim description As Xml.XmlElement = createDescription(document, partAmo, erreur)

        Dim identifiantPS As Xml.XmlElement = createIdentifiantPS(document)

        ' OrganismeAMO is always present and holds the group 1310 code read by lireFacture.
        Dim currentElement3 As Xml.XmlElement = document.CreateElement("OrganismeAMO", mainNamespace)

        Dim currentElement4 As Xml.XmlElement = document.CreateElement("CodeOrganisme", mainNamespace)

        currentElement4.InnerText = organismeAMO

        currentElement3.AppendChild(currentElement4)

        Dim organismeComplementaire As Xml.XmlElement = Nothing

        If casSpecialAvantRapportsAmcDisponible = False Then
            organismeComplementaire = createOrganismeComplementaire(document)
        End If

        Dim currentElement6 As Xml.XmlElement = createFacture(document)

        Dim assure As Xml.XmlElement = createAssure(document)

        Dim beneficiaireSoins As Xml.XmlElement = createBeneficiaireSoins(document)

        Dim logicielPS As Xml.XmlElement = createLogicielPS(document)

        Dim montantsPSDemandes As Xml.XmlElement = createMontantsPSDemandes(document)

        ' Built last because it reassigns partAmo, which envoyerRapport then stores as the report
        ' type.
        Dim listeRSP As Xml.XmlElement = createRSPs(document)

        ' Children are appended only after all builders have run, so the build order and the
        ' document order can differ without effect.
        root.AppendChild(description)

        root.AppendChild(identifiantPS)

        root.AppendChild(currentElement3)

        If organismeComplementaire IsNot Nothing Then
            root.AppendChild(organismeComplementaire)
        End If

        root.AppendChild(currentElement6)

        root.AppendChild(assure)

        root.AppendChild(beneficiaireSoins)

        root.AppendChild(logicielPS)

        root.AppendChild(montantsPSDemandes)

        root.AppendChild(listeRSP)

        document.AppendChild(root)

        Dim path As String = My.Application.Info.DirectoryPath

        ' A copy is written next to the executable and is overwritten by each new report.
        document.Save(path + "\rapportDeReclamation.xml")

        ' The document is already saved to disk when the send starts, so the copy exists even if
        ' the send fails or stops on the region code.
        envoyerRapport(document)

        ' Reached on every path that gets past the lookups, because envoyerRapport returns
        ' normally even when it shows an error.
        rsfse.Close()

        LotFSE.Close()


    End Sub

    Private Sub SendCompletedCallback()

    End Sub

    ''' <summary>
    ''' Reads the SMTP settings for the current protocol and builds the subject and file names from
    ''' a timestamp and counter. It chooses test or live recipients, sends the XML stream as an
    ''' attachment and records the send in ENVOI_RR. It only records when the send succeeds.
    ''' </summary>
    Private Sub envoyerRapport(ByRef xmlDocument As Xml.XmlDocument)

        Dim section As String

        Dim fichierIni As String

        section = ""

        fichierIni = ""

        ' The protocol selects the configuration file and section. Any value other than 1, 2 or 3
        ' leaves both empty.
        If iprotocole = 1 Then

            section = "0" + situcps(situec).Fields(8)

            fichierIni = "rss.ini"

        ElseIf iprotocole = 2 Then

            section = "0" + situcps(situec).Fields(8) + situcps(situec).Fields(9)

            fichierIni = "fisisv32.ini"

        ElseIf iprotocole = 3 Then

            section = "WS_0" + situcps(situec).Fields(8) + situcps(situec).Fields(9)

            fichierIni = "fisisv32.ini"

        End If

        Dim resultstr As New String(" "c, 256)

        Dim l As Integer

        l = GetPrivateProfileString(section, "SmtpServer", "", resultstr, 255, fichierIni)

        Dim SmtpServer As String = Strings.Left(resultstr, l)

        ' Port 25 is used when the key is absent.
        l = GetPrivateProfileint(section, "Smtpport", 25, fichierIni)

        Dim smtpPort As Integer = l

        Dim smtpcredential As System.Net.NetworkCredential = Nothing

        ' Credentials are used only when Smtplogin is 1. The user and password are stored
        ' Base64-encoded and decoded here.
        If GetPrivateProfileint(section, "Smtplogin", Nothing, fichierIni) = 1 Then

            Dim userName As String

            Dim userpassword As String

            l = GetPrivateProfileString(section, "Smtpuser", "", resultstr, 255, fichierIni)

            userName = Strings.Left(resultstr, l)

            l = GetPrivateProfileString(section, "Smtppassword", "", resultstr, 255, fichierIni)

            userpassword = Strings.Left(resultstr, l)

            userName = Internet.Base64Decode(userName)

            userpassword = Internet.Base64Decode(userpassword)

            ' The credential is created only when login is enabled and is otherwise passed to
            ' initialiserClientSMTP as Nothing.
            smtpcredential = New System.Net.NetworkCredential(userName, userpassword)

        End If

        Dim enableSMTPSSL As Boolean

        ' This flag is read from tcecini, not from the file chosen above.
        enableSMTPSSL = CBool(truesiun(GetPrivateProfileint(section, "enableSMTPSSL", Nothing, tcecini)))

        l = GetPrivateProfileString(section, "MailAddr", "", resultstr, 255, fichierIni)

        Dim expediteur As String = Strings.Left(resultstr, l)

        ' The counter is shared by all instances and is formatted on five digits. For example,
        ' 20170305143000 followed by 00001 gives 2017030514300000001, so reports sent in the same
        ' second by one process get distinct names.
        compteurRapport = compteurRapport + 1

        Dim nomFichier As String

        nomFichier = Date.Now.ToString("yyyyMMddHHmmss")

        nomFichier = nomFichier + compteurRapport.ToString("D5")

        ' The subject carries the PS number and the same timestamp-and-counter stem as the
        ' attachment names, which lets a stored subject be matched with its file.
        Dim sujet As String = "RR140700/" & num_ps & "/" & nomFichier

        Dim stream As New IO.MemoryStream

        Dim swm As New IO.StreamWriter(stream)

        ' Saving through the StreamWriter puts the document bytes into the memory stream.
        xmlDocument.Save(swm)

        ' Rewinding makes the next Write replace the first bytes of the saved document with the
        ' declaration text instead of appending it.
        stream.Position = 0

        Dim currentdeclaration As String = "<?xml version=""1.0"" encoding=""UTF-8""?>"

        Dim bytes() As Byte

        bytes = System.Text.Encoding.UTF8.GetBytes(currentdeclaration)

        Dim codeRegion As String

        stream.Write(bytes, 0, bytes.Length)

        l = GetPrivateProfileString("reclamation", "codeRegion", "00", resultstr, 255, tcecini)

        ' Only the first two characters are used.
        codeRegion = Strings.Left(resultstr, 2)

        If bloc1cps.Fields IsNot Nothing Then
            If bloc1cps.Fields.Count >= 2 Then
                ' A card whose field 2 starts with "99" switches to the test recipients.
                ' carte_de_test is only ever set to True here.
                If Strings.Left(bloc1cps.Fields(2), 2) = "99" Then
                    carte_de_test = True
                End If
            End If
        End If

        Dim destinataire As String = ""

        Dim certificatAdresse As String = ""

        Dim typeFichierSV As String = ""

        ' Test mode and live mode differ in recipient, certificate name and file type. The live
        ' recipient is built from the region code.
        If carte_de_test Then

            destinataire = "cesi.test@cesi.rss.fr"

            certificatAdresse = "cesi_pj.test@test.rss.fr"

            typeFichierSV = "CESITEST/XML/ZK"

        Else

            ' In live mode the default region "00" stops the send, and no ENVOI_RR row is written.
            If codeRegion = "00" Then

                MessageBox.Show("erreur code region invalide : 00")

                Exit Sub

            Else

                destinataire = "cesi.r" + codeRegion + "@cesi.rss.fr"

                certificatAdresse = "cesi_pj.reel@reel.rss.fr"

                typeFichierSV = "CESI/XML/ZK"

            End If

        End If

        ' The SMTP client is configured with the settings read above before envoyerSMTP is called.
        initialiserClientSMTP(SmtpServer, smtpPort, expediteur, smtpcredential, enableSMTPSSL)

        ' The ENVOI_RR row is written only when the send succeeds. State 3 is recorded, and the
        ' acknowledgement fields stay empty.
        If envoyerSMTP(New SMTPUtil.appelSmtpStructure With {
                .adresseDestinataire = destinataire,
                .sujetMessage = sujet,
                .typeFichier = typeFichierSV,
                .fluxATransmettre = stream,
                .nomFichierJoint = num_ps & "-rr-" & nomFichier & ".gz",
                .nomCertificat = certificatAdresse,
                .certificatSesamVitale = True,
                .nomDuFichierCompresse = num_ps & "-rr-" & nomFichier & ".xml"}) Then

            ' Opened append-only because the only action here is adding one row.
            rs = bdd.OpenRecordset("select * from ENVOI_RR", DAO.RecordsetTypeEnum.dbOpenDynaset, DAO.RecordsetOptionEnum.dbAppendOnly)

            rs.AddNew()

            ' noFseRsp is stored rather than noFse, so the row carries the number the caller gave,
            ' not a remapped code.
            rs.Fields("ENV_NO_FSE").Value = noFseRsp

            rs.Fields("ENV_NOM_PRAT").Value = situcps(situec).Fields(8)

            ' Date and time are joined as text with a space between them.
            rs.Fields("ENV_DATE_ENVOI").Value = Today & " " & TimeOfDay

            rs.Fields("ENV_RSS_SUJET").Value = sujet

            rs.Fields("ENV_RSS_DEST").Value = destinataire

            rs.Fields("ENV_ETAT").Value = 3

            rs.Fields("ENV_REGION").Value = codeRegion

            ' The claim text typed by the user is kept with the send record.
            rs.Fields("ENV_BLOC").Value = Me.reclamationText.Text

            rs.Fields("ENV_DATE_ARL").Value = Nothing

            rs.Fields("ENV_ACCEPTE").Value = Nothing

            ' The report type is 0 for the AMO part and 1 otherwise, using partAmo as createRSPs
            ' left it.
            If partAmo Then

                rs.Fields("ENV_TYPE_RAPPORT").Value = 0

            Else

                rs.Fields("ENV_TYPE_RAPPORT").Value = 1

            End If

            rs.Update()

            rs.Close()

        Else

            MessageBox.Show("Erreur dans la transmission du rapport de réclamation à l'adresse " & destinataire)

        End If

        ' The memory stream is released after either outcome of the send.
        stream.Close()

    End Sub

    Private Sub testMessageOCT(ByVal message As String)


        Dim stream As New IO.MemoryStream

        Dim bytes() As Byte

        bytes = System.Text.Encoding.UTF8.GetBytes(message)

        stream.Write(bytes, 0, bytes.Length)

        If bloc1cps.Fields IsNot Nothing Then
            If bloc1cps.Fields.Count >= 2 Then
                If Strings.Left(bloc1cps.Fields(2), 2) = "99" Then
                    carte_de_test = True
                End If
            End If
        End If

        envoyerSMTP(New SMTPUtil.appelSmtpStructure With {
            .adresseDestinataire = "tests@fournisseur.example",
            .sujetMessage = "ART/00000991109703/201701241732",
            .typeFichier = "ART/ER",
            .fluxATransmettre = stream,
            .nomFichierJoint = num_ps & ".txt",
            .nomCertificat = "",
            .certificatSesamVitale = True,
            .nomDuFichierCompresse = num_ps & ".txt"})

    End Sub

    ''' <summary>
    ''' Refuses an empty claim text, then runs the whole generation and send before closing the
    ''' form.
    ''' </summary>
    Private Sub btEnvoyer_Click(sender As Object, e As EventArgs) Handles btEnvoyer.Click

        ' Only a fully empty text is refused. Whitespace alone passes.
        If Me.reclamationText.Text.Length = 0 Then

            MessageBox.Show("Veuillez rentrer l'objet de votre réclamation")

            Exit Sub

        End If

        genererRapportDeReclamation()

        ' The form closes even when generation stopped early or the send failed.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes the form without generating or sending anything.
    ''' </summary>
    Private Sub btAnnuler_Click(sender As Object, e As EventArgs) Handles btAnnuler.Click

        Me.Close()

    End Sub

    Private Sub reclamationText_TextChanged(sender As Object, e As EventArgs) Handles reclamationText.TextChanged

    End Sub

    ''' <summary>
    ''' Succes has no branch in createDescription, so Type is written empty for it.
    ''' </summary>
    Enum typeErreurPourReclamation

        Succes
        EnCours
        Rejete
        EnAnomalie

    End Enum

    ''' <summary>
    ''' Outcome of one payment return. Succes leaves out ListeRejet and always writes the transfer.
    ''' Under gestion unique, AMO_et_AMC is the only outcome that drops the transfer.
    ''' </summary>
    Enum typeRejetPourReclamation

        Succes
        AMO_ou_part_RSP
        AMC
        AMO_et_AMC

    End Enum


End Class
