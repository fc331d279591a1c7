Option Compare Text

Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Dispatcher
Imports System.ServiceModel.Description
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports TLSi_AssertionLibrary

''' <summary>
''' Shared state for every service call. The factory is created on first use by whichever entry
''' point runs first, and the same instance is reused after that.
''' </summary>
Public Module ServiceCommon

    ' instance de la factory d'assertion : CommonServices.factory, que lit l'inspecteur de messages
    ' indique si les attributs pour la dentisterie sont initialisés
    Dim attributs_initialises As Boolean = False



    ''' <summary>
    ''' retourne le message d'erreur code + message en style chaine javascript
    ''' </summary>
    '''<param name="faultException">exception</param>
    Public Function GetMessageFault(ByVal faultException As FaultException, ByRef returnCode As String) As String

        Dim returnMessage As String = ""
        Dim messageFault As MessageFault = faultException.CreateMessageFault()
        Dim messageError As String = "EXCEPTION MESSAGE:" & vbNewLine & faultException.Message & vbNewLine
        Dim errornameSpace As String = "CODE NAMESPACE   : " & faultException.Code.Namespace
        Dim errorName As String = "CODE NAME        : " & faultException.Code.Name

        ' Get the errors collection from a message fault.
        Dim logicalErrors As New Dictionary(Of String, String)
        If (messageFault.HasDetail = True) Then
            Using reader As XmlDictionaryReader = messageFault.GetReaderAtDetailContents
                ' Each element is read whole by ReadElementString, which moves the reader past it.
                ' End tags are consumed separately, so the loop only stops at EOF.
                While (reader.EOF = False)
                    If (reader.NodeType <> XmlNodeType.EndElement) Then
                        Dim KeyInfo As String = reader.LocalName
                        Dim code As String = ""
                        If (reader.AttributeCount <> 0) Then
                            code = reader.GetAttribute("code")
                        End If
                        ' For code "E12" and text "Carte absente", the entry becomes "E12)", two
                        ' line breaks, then "Carte absente".
                        Dim DetailMessage As String = code & ")" & System.Environment.NewLine & System.Environment.NewLine & reader.ReadElementString
                        ' Entries are keyed by element local name. A second element with the same
                        ' name is appended to the existing entry.
                        If logicalErrors.ContainsKey(KeyInfo) Then
                            logicalErrors(KeyInfo) = logicalErrors(KeyInfo) & System.Environment.NewLine & DetailMessage
                        Else
                            logicalErrors.Add(KeyInfo, DetailMessage)
                        End If
                    Else
                        reader.ReadEndElement()
                    End If

                End While
            End Using
        End If

        ' When detail entries exist, only a short header is written and the details follow.
        ' Otherwise the header carries the fault namespace, name and exception message.
        If (logicalErrors.Count > 0) Then

            Dim CodeLibelleErreur As String = "erreur inconnue"
            ' The sub-code may be absent. In that case the label falls back to "erreur inconnue".
            If (Not (messageFault.Code.SubCode Is Nothing)) Then
                CodeLibelleErreur = messageFault.Code.SubCode.Name
            End If
            returnMessage = "erreur lors de l'appel : (" & CodeLibelleErreur & ", " & vbNewLine & "reason = " & messageFault.Reason.ToString & ","
        Else
            returnMessage = errornameSpace & vbNewLine & errorName & vbNewLine & messageError & vbNewLine & "erreur lors de l'appel : (" & If(messageFault.Code.SubCode Is Nothing, "erreur inconnue", messageFault.Code.SubCode.Name) & ")" & vbNewLine & "reason = " & messageFault.Reason.ToString() & vbNewLine
        End If

        For Each detailEnumerator As KeyValuePair(Of String, String) In logicalErrors
            returnMessage = returnMessage + detailEnumerator.Value + System.Environment.NewLine
        Next
        returnCode = If(messageFault.Code.SubCode Is Nothing, messageFault.Code.Name, messageFault.Code.SubCode.Name)
        Return returnMessage

    End Function

    Public Function deserializeFromFile(ByVal fichier As String, ByVal type As Type, ByVal namespaceUrl As String) As Object
        Dim rep As Object = Nothing
        ' The file is opened before the Try, so a missing or locked file throws to the caller.
        ' Serialization errors instead go to the console, and Nothing is returned.
        Dim StreamReader As System.IO.StreamReader = New IO.StreamReader(fichier)
        Try
            Dim ser As XmlSerializer = New XmlSerializer(type, namespaceUrl)
            rep = ser.Deserialize(StreamReader)
        Catch ex As Exception
            Console.WriteLine(ex)
        Finally
            StreamReader.Close()
        End Try
        Return rep
    End Function

    ' permet de sérializer un objet dans un fichier
    ' le namespaceUrl est déduit à partir de la première page du wsdl
    Public Sub serializeToFile(ByVal fichier As String, ByVal rep As Object, ByVal namespaceUrl As String)
        ' StreamWriter replaces any existing file. A serialization error is only written to the
        ' console, which can leave a partial or empty file.
        Dim tw As New IO.StreamWriter(fichier)
        Try
            Dim ser As XmlSerializer = New XmlSerializer(rep.GetType(), namespaceUrl)
            ser.Serialize(tw, rep)
        Catch ex As Exception
            Console.WriteLine(ex)
        Finally
            tw.Close()
        End Try
    End Sub

    Public Function initialiser_carte_vitale(ByVal g_resVitale As String, ByRef compteur As Integer) As Boolean
        Try
            If factory Is Nothing Then
                factory = New AssertionFactory
            End If
            ' compteur is passed by reference to the factory, which may update it. Only STATUT_PRET
            ' counts as success.
            If factory.initialiserCarteVitale(g_resVitale, compteur) = LordeRia.NFCReader.Statut_Lecteur.STATUT_PRET Then
                Return True
            End If

            Return False
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try

    End Function

    Public Sub lireCartePS_Internal(ByVal g_cps As String, ByVal g_resVitale As String, ByVal code_porteur As String)
        Try
            If factory Is Nothing Then
                factory = New AssertionFactory
            End If

            factory.initialize_cps_signature(g_cps, g_resVitale, 0, 0, code_porteur)
            ' Reading a new practitioner card clears the flag. The next service initialization
            ' then rebuilds the attribute statement.
            attributs_initialises = False
        Catch ex As Exception
            ' Log line fields are separated by semicolons: timestamp, REQUETE, ERR, then the
            ' message and full exception text. The line is appended, never overwritten.
            Dim trace As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";" & "ERR" & ";" & ex.Message & " details : " & ex.ToString & vbNewLine
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/TLSI/FisiADR.log", trace, True)
        End Try
    End Sub

    Public Sub lire_carte_ps_pour_callback(ByVal cpsResource As String, ByVal vitaleResource As String, ByVal codePin As String)
        LordeRia.CDC120.FISISV_LireCartePS(cpsResource, vitaleResource, codePin)
    End Sub

    ''' <summary>
    ''' insère les entêtes http
    ''' </summary>
    ''' <param name="endPoint">le point d'accès du service</param>
    Public Function common_service_initialization(ByRef endPoint As ServiceEndpoint, ByVal useVitale As Boolean, ByVal identifiant_Type As String, ByVal code_specialite As String, ByVal cps_id As String, ByVal vitale_id As String, ByVal compteur As Integer, ByVal g_cps As String, ByVal g_resVitale As String) As Boolean

        endPoint.Address = New EndpointAddress(AdresseLPS())
        ' ajout des assertions
        If factory Is Nothing Then
            factory = New AssertionFactory
        End If
        ' The attribute statement is built once and kept across calls until lireCartePS_Internal
        ' clears the flag.
        If attributs_initialises = False Then
            factory.avecSignatureVitale = False
            Dim a1 As New TLSi_AssertionLibrary.SamlAttribute("identifiantFacturation", identifiant_Type)
            Dim a8 As New TLSi_AssertionLibrary.SamlAttribute("codeSpecialiteAMO", "80")
            factory.AttributeStatementPS = New SamlAttributeStatement
            factory.AttributeStatementPS.addAttribute(a1)
            factory.AttributeStatementPS.addAttribute(a8)

            attributs_initialises = True
        End If
        Try
            If factory.initialize_assertions(False, cps_id, vitale_id, compteur, useVitale, g_cps, g_resVitale, 0, 0) = False Then
                Return False
            End If
        Catch ex As AssertionException
            ' An invalid practitioner card is reported as False, like any other init failure.
            ' Every other AssertionException still reaches the caller.
            If (ex.ToString.Contains("CPS non valide")) Then
                Return False
            Else
                Throw 'throw du milieu ... privilégier plutot la propagation de l'exception "AssertionException"
            End If
        End Try

        ' The inspector is built only after the assertions were initialized successfully, so it
        ' works from the factory state set up just above.
        endPoint.Behaviors.Add(New LordeRia.MessageInspector(useVitale, False)) 'throws AssertionException
        Return True
    End Function

    ' données de l'appel en cours, recopiées de la structure d'appel et de la carte CPS par InitialiserServiceDeStructure
    Public numserie As String = ""
    Public compteur As Integer
    Public NIR_Assure As String = ""
    Public Cle_NIR_Assure As String = ""
    Public Code_Regime As String = ""
    Public Code_Caisse As String = ""
    Public Code_Centre As String = ""
    Public NIR_Beneficiaire As String = ""
    Public Cle_NIR_Beneficiaire As String = ""
    Public date_Certification_NIR As String = ""
    Public Date_Naissance As String = ""
    Public rang As String = ""
    Public nom_usuel As String = ""
    Public nom_patronymique As String = ""
    Public prenom_beneficiaire As String = ""
    Public type_Id_National As String = ""
    Public id_National As String = ""
    Public identifiant_Type As String = ""
    Public cle_Identifiant_Type As String = ""
    Public Code_specialite As String = ""
    Public vrai_code_specialite As String = ""
    Public versiontc As String = ""
    Public Numerodinstancelps As String = ""
    ' ressources des lecteurs CPS et Vitale
    Public G_resCPS As String = ""
    Public G_resVitale As String = ""
    ' certificat client des appels en TLS mutuel, quand il y en a un
    Public certificatMTLS As System.Security.Cryptography.X509Certificates.X509Certificate2 = Nothing

    ' un seul appel à la fois prépare les assertions (carte CPS, carte Vitale)
    Private tlsi_mutex As New System.Threading.SemaphoreSlim(1, 1)

    Public Sub release_tlsi_mutex()
        If tlsi_mutex.CurrentCount = 0 Then tlsi_mutex.Release()
    End Sub

    Public Function getCPS_Status() As AssertionFactory.CPS_Status
        If factory Is Nothing Then Return AssertionFactory.CPS_Status.CPS_UNDEFINED
        Return factory.CpsStatus()
    End Function

    ''' <summary>
    ''' lit la carte CPS avec le code porteur saisi puis prépare la signature des assertions ; un code
    ''' refusé par la carte est signalé comme la librairie le signale (interface_entree_cps)
    ''' </summary>
    Public Function lireCartePS_CodePin(ByVal codePin As String) As Boolean
        Dim retour As Integer = LordeRia.CDC120.FISISV_LireCartePS(G_resCPS, G_resVitale, codePin)
        If retour = &HF003 Then
            MsgBox("Attention code porteur invalide" & vbLf & vbCr & "Vérifiez-le et réessayez" & vbLf & vbCr &
                   "Attention vous risquez de bloquer votre carte au bout de trois tentatives" & vbLf & vbCr &
                   "Sinon annulez l'opération")
        End If
        codepinOK = (retour = 0)
        If codepinOK Then lireCartePS_Internal(G_resCPS, G_resVitale, codePin)
        Return codepinOK
    End Function

    ' identifiant de l'instance du logiciel : lu dans l'ini, créé au premier appel
    Public Function getInstanceTransCAM(ByVal ini As String) As String
        Dim valeur As String = Space(255)
        Dim lu As Integer = GetPrivateProfileString("general", "instanceTranscam", "", valeur, 255, ini)
        If lu = 0 Then
            valeur = System.Guid.NewGuid.ToString
            WritePrivateProfileString("general", "instanceTranscam", valeur, ini)
            Return valeur
        End If
        Return Left(valeur, lu)
    End Function

    Public Function CreateMessageID() As AttributedURIType
        Dim messageID As New AttributedURIType
        messageID.Value = "uuid:" & System.Guid.NewGuid.ToString
        Return messageID
    End Function

    ''' <summary>
    ''' contexte LPS : IDAM est le numéro d'autorisation, versionAutorisee la version qui lui est liée,
    ''' Version celle du logiciel (la version autorisée quand elle est vide)
    ''' </summary>
    Public Function CreateContexteLPS(ByVal Emetteur As String, ByVal Nom As String, ByVal IDAM As String, ByVal versionAutorisee As String, ByVal Version As String) As ContexteLPS
        Dim contexte As New ContexteLPS
        contexte.Emetteur = Emetteur
        contexte.Temps = Date.UtcNow
        contexte.Id = System.Guid.NewGuid.ToString
        contexte.Version = "01_00"
        contexte.Nature = "CTXLPS"
        contexte.LPS = New ServiceAUTH_APCV.LOGICIEL
        contexte.LPS.IDAM = New ServiceAUTH_APCV.IdentiteStringRef
        contexte.LPS.IDAM.R = "4"
        contexte.LPS.IDAM.Value = IDAM
        contexte.LPS.Version = IIf(String.IsNullOrEmpty(Version), versionAutorisee, Version)
        contexte.LPS.Nom = Nom
        contexte.LPS.Instance = Numerodinstancelps
        Return contexte
    End Function

    ''' <summary>
    ''' contexte BAM du bénéficiaire en cours ; la date de certification du NIR n'est envoyée qu'avec avecDateCertification
    ''' </summary>
    Public Function Create_Bam(ByVal cps_id As String, ByVal avecDateCertification As Boolean) As ContexteBAM
        Dim bam As New ContexteBAM
        bam.Version = "01_02"
        bam.Id = System.Guid.NewGuid.ToString
        bam.Temps = Date.Now
        bam.Emetteur = cps_id
        bam.COUVERTURE = New Couverture
        bam.COUVERTURE.GrandRegime = Code_Regime
        bam.COUVERTURE.Organisme = Code_Caisse
        bam.COUVERTURE.CodeCentre = Code_Centre
        bam.COUVERTURE.ASSURE = New Assure
        bam.COUVERTURE.ASSURE.Id = New NIR
        bam.COUVERTURE.ASSURE.Id.Num = NIR_Assure
        bam.COUVERTURE.ASSURE.Id.Cle = Cle_NIR_Assure
        bam.COUVERTURE.BENEFICIAIRE = New Beneficiaire
        bam.COUVERTURE.BENEFICIAIRE.DateNai = GetDateText_YYYY_MM_DD_FromXMLDate(Date_Naissance)
        bam.COUVERTURE.BENEFICIAIRE.Rang = rang
        If NIR_Beneficiaire <> "" Then
            bam.COUVERTURE.BENEFICIAIRE.Nir = New NIRCertifie
            bam.COUVERTURE.BENEFICIAIRE.Nir.Num = NIR_Beneficiaire
            bam.COUVERTURE.BENEFICIAIRE.Nir.Cle = Cle_NIR_Beneficiaire
            If avecDateCertification And fonctionsCommunes.videsinothing(date_Certification_NIR).Length = 8 Then
                bam.COUVERTURE.BENEFICIAIRE.Nir.DateCertification = CDate(GetDateText_YYYY_MM_DD_FromXMLDate(date_Certification_NIR))
                bam.COUVERTURE.BENEFICIAIRE.Nir.DateCertificationSpecified = True
            End If
        End If
        Return bam
    End Function

    ' "AAAAMMJJ" devient "AAAA-MM-JJ"
    Public Function GetDateText_YYYY_MM_DD_FromXMLDate(ByVal xmlDate As String) As String
        Return Mid(xmlDate, 1, 4) & "-" & Mid(xmlDate, 5, 2) & "-" & Mid(xmlDate, 7, 2)
    End Function

    ' "JJ/MM/AAAA" devient "AAAA-MM-JJ"
    Public Function GetDateText_YYYY_MM_DD_From_DD_MM_YYYY(ByVal xmlDate As String) As String
        Return Mid(xmlDate, 7, 4) & "-" & Mid(xmlDate, 4, 2) & "-" & Mid(xmlDate, 1, 2)
    End Function

    ''' <summary>
    ''' structure d'appel d'un téléservice pour le bénéficiaire benec de la carte Vitale lue
    ''' </summary>
    Public Function InitialiserStructureTeleservice(ByVal benec As Integer, ByVal useVitale As Boolean) As AppelTeleserviceStructure
        Dim appel As New AppelTeleserviceStructure
        appel.useVitale = useVitale
        ' sans carte Vitale lue (une ApCV à authentifier), la structure n'a pas de données de carte
        If VITALE.assure.Fields Is Nothing Then Return appel
        appel.nirAssure = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        appel.cle_nir_assure = VITALE.assure.Fields(VITALE_CLE_MATRICULE)
        appel.regime = VITALE.assure.Fields(VITALE_CODE_REGIME)
        appel.code_caisse = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
        appel.code_centre = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
        appel.numserie_vitale = VITALE.assure.Fields(VITALE_NUMERO_SERIE)
        appel.dateNaissance = VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)
        appel.rang = VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE)
        appel.nom_usuel = VITALE.benef(benec).Fields(VITALE_NOM_USUEL)
        appel.nom_patro = VITALE.benef(benec).Fields(VITALE_NOM_PATRO)
        appel.prenom_beneficiare = VITALE.benef(benec).Fields(VITALE_PRENOM)
        appel.nir_beneficiaire = VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE) & ""
        appel.cle_nir_beneficiaire = VITALE.benef(benec).Fields(VITALE_CLE_NIR_CERTIFIE) & ""
        ' en lecture de la carte, la date de certification du NIR n'est pas envoyée, ni une date nulle
        appel.date_certification = ""
        If Not useVitale Then
            appel.date_certification = VITALE.benef(benec).Fields(VITALE_DATE_NIR_CERTIFIE) & ""
            If appel.date_certification.Trim("0"c) = "" Then appel.date_certification = ""
        End If
        Return appel
    End Function

    ''' <summary>
    ''' recopie la structure d'appel et la situation de la carte CPS dans les données de l'appel en cours
    ''' </summary>
    Public Sub InitialiserServiceDeStructure(ByVal appel As AppelTeleserviceStructure)
        numserie = appel.numserie_vitale
        NIR_Assure = appel.nirAssure
        Cle_NIR_Assure = appel.cle_nir_assure
        Code_Regime = appel.regime
        Code_Caisse = appel.code_caisse
        Code_Centre = appel.code_centre
        NIR_Beneficiaire = appel.nir_beneficiaire
        Cle_NIR_Beneficiaire = appel.cle_nir_beneficiaire
        date_Certification_NIR = appel.date_certification
        Date_Naissance = appel.dateNaissance
        rang = appel.rang
        nom_usuel = appel.nom_usuel
        nom_patronymique = appel.nom_patro
        prenom_beneficiaire = appel.prenom_beneficiare
        type_Id_National = bloc1cps.Fields(CPS_TYPE_IDENT)
        id_National = bloc1cps.Fields(CPS_NUMERO_IDENT)
        identifiant_Type = situcps(situec).Fields(CPS_IDENT_FACTURATION)
        cle_Identifiant_Type = situcps(situec).Fields(CPS_CLE_IDENT_FACTURATION)
        Code_specialite = situcps(situec).Fields(CPS_CODE_SPECIALITE)
        vrai_code_specialite = Code_specialite
        compteur = CVcompteur
    End Sub

    ''' <summary>
    ''' initialisation commune d'un appel : adresse du service (url, sinon celle de l'assurance maladie),
    ''' assertions de la carte CPS, de la carte Vitale ou du contexte ApCV, inspecteur qui les ajoute aux messages
    ''' </summary>
    Public Function common_service_initialization(ByVal useVitale As Boolean, ByVal identifiant_Type As String, ByVal code_specialite As String, ByVal cps_id As String, ByVal vitale_id As String, ByVal compteur As Integer, ByVal g_cps As String, ByVal g_resVitale As String, ByRef endPoint As ServiceEndpoint, ByVal url As String, ByVal contexteAPCV As String) As Boolean
        tlsi_mutex.Wait()
        Try
            If url = "" Then url = AdresseLPS()
            endPoint.Address = New EndpointAddress(url)
            If factory Is Nothing Then
                factory = New AssertionFactory
            End If
            If attributs_initialises = False Then
                factory.avecSignatureVitale = False
                factory.AttributeStatementPS = New SamlAttributeStatement
                factory.AttributeStatementPS.addAttribute(New TLSi_AssertionLibrary.SamlAttribute("identifiantFacturation", identifiant_Type))
                factory.AttributeStatementPS.addAttribute(New TLSi_AssertionLibrary.SamlAttribute("codeSpecialiteAMO", code_specialite))
                attributs_initialises = True
            End If
            Dim useAPCV As Boolean = Not String.IsNullOrEmpty(contexteAPCV)
            If useAPCV Then
                factory.AttributeStatementAPCV = New SamlAttributeStatement
                factory.AttributeStatementAPCV.addAttribute(New TLSi_AssertionLibrary.SamlAttribute("identifiantContexteApCV", contexteAPCV))
            End If
            ' the time of the assertions made for this call (their IssueInstant)
            AssertionFactory.tempsGenerationAdr = Date.Now
            AssertionFactory.tempsGenerationAdrUTC = Date.UtcNow
            Try
                If factory.initialize_assertions(False, cps_id, vitale_id, compteur, useVitale, g_cps, g_resVitale, 0, 0, AssertionFactory.CPS_Status.CPS_UNDEFINED, useAPCV) = False Then
                    Return False
                End If
            Catch ex As AssertionException
                If (ex.ToString.Contains("CPS non valide")) Then
                    Return False
                Else
                    Throw
                End If
            End Try
            endPoint.Behaviors.Add(New LordeRia.MessageInspector(useVitale, useAPCV))
            Return True
        Finally
            release_tlsi_mutex()
        End Try
    End Function

    ''' <summary>
    ''' adresse des téléservices de l'assurance maladie : celle de qualification en agrément ou avec
    ''' une carte de test, sinon celle de production, à moins que la clé lps de la section
    ''' [Teleservices] de tcsoin.ini ne la donne
    ''' </summary>
    Public Function AdresseLPS() As String
        ' Either condition switches every call to the qualification endpoint instead of
        ' production.
        If encoursagrement = 1 Or carte_de_test = True Then
            Return structures_publiques_generales.parametre("Teleservices", "lps", "https://qualiflps.services-ps.ameli.fr/lps")
        End If
        Return structures_publiques_generales.parametre("Teleservices", "lps", "https://services-ps.ameli.fr/lps")
    End Function

    ''' <summary>
    ''' liaison des clients des téléservices : SOAP 1.2 sur HTTP, sous TLS pour une adresse https ;
    ''' sans WS-Addressing, les contrats portant eux-mêmes l'en-tête MessageID
    ''' </summary>
    Public Function LiaisonTeleservice(ByVal url As String) As Channels.Binding
        Dim transport As Channels.HttpTransportBindingElement = New Channels.HttpTransportBindingElement
        If url.StartsWith("https:", StringComparison.OrdinalIgnoreCase) Then transport = New Channels.HttpsTransportBindingElement
        ' les profils ApCV qui listent de nombreux bénéficiaires dépassent les 64 Ko par défaut
        transport.MaxReceivedMessageSize = 50000000
        Return New Channels.CustomBinding(New Channels.TextMessageEncodingBindingElement(Channels.MessageVersion.Soap12, System.Text.Encoding.UTF8), transport)
    End Function

    ' objet sérialisé en XML, en chaîne
    Public Function SerializeContenuToString(ByVal contenu As Object, ByVal namespaceUrl As String) As String
        Dim ser As XmlSerializer = New XmlSerializer(contenu.GetType(), namespaceUrl)
        Using sw As New StringWriter()
            ser.Serialize(sw, contenu)
            Return sw.ToString()
        End Using
    End Function

    ''' <summary>
    ''' décode un texte encodé "quoted-printable" (mode "Q" : le _ vaut une espace) ou en base64 (mode "B")
    ''' </summary>
    Public Function DecodeQuotedPrintablesWithEncodingSimple(ByVal encodage As System.Text.Encoding, ByVal texte As String, ByVal mode As String) As String
        If mode.ToUpper() = "B" Then Return encodage.GetString(Convert.FromBase64String(texte))
        Dim octets As New List(Of Byte)
        Dim i As Integer = 0
        While i < texte.Length
            Dim c As Char = texte(i)
            If c = "="c AndAlso i + 2 < texte.Length AndAlso Uri.IsHexDigit(texte(i + 1)) AndAlso Uri.IsHexDigit(texte(i + 2)) Then
                octets.Add(Convert.ToByte(texte.Substring(i + 1, 2), 16))
                i += 3
            ElseIf c = "="c AndAlso i + 1 < texte.Length AndAlso (texte(i + 1) = vbCr OrElse texte(i + 1) = vbLf) Then
                i += If(i + 2 < texte.Length AndAlso texte(i + 1) = vbCr AndAlso texte(i + 2) = vbLf, 3, 2)
            Else
                octets.AddRange(encodage.GetBytes(If(c = "_"c AndAlso mode.ToUpper() = "Q", " ", c.ToString())))
                i += 1
            End If
        End While
        Return encodage.GetString(octets.ToArray())
    End Function

    ''' <summary>
    ''' L'assertion PS gardée dans TLSI/assertionPS.xml vaut encore pour cette carte (identifiant
    ''' national, champs 1 et 2 de la CPS) : même NameID, et émise il y a moins que la validité d'une
    ''' assertion PS (une heure tant que la factory ne l'a pas fixée).
    ''' </summary>
    Public Function IsAssertionPsValide(ByVal cps_id As String) As Boolean
        Dim fichier As String = CommonServices.cheminInstanceApplication & "/TLSI/assertionPS.xml"
        If Not File.Exists(fichier) Then Return False
        Try
            Dim assertion As XDocument = XDocument.Load(fichier)
            Dim saml As XNamespace = "urn:oasis:names:tc:SAML:2.0:assertion"
            If assertion.Descendants(saml + "NameID").First().Value <> cps_id Then Return False
            Dim emission As Date = CDate(assertion.Root.Attribute("IssueInstant")).ToUniversalTime
            Dim validite As Double = If(factory Is Nothing OrElse factory.ValiditeAssertionPS = 0, 3600, factory.ValiditeAssertionPS)
            Return emission.AddSeconds(validite) > Date.UtcNow
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
