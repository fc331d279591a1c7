' Queries a remote directory web service for a complementary insurer's addressing data and keeps
' the chosen entry in resultat_annuaire. appelAnnuaireIndex picks an insurer number from a
' beneficiary's card data and passes it to appelAnnuaire2. appelAnnuaire2 finds a client
' certificate in the current user's store and builds the request, including a practice domain from
' getDomainePS. It then calls search and resolves zero, one or several results, using a selection
' dialog for several. Failures are written to log files under TLSI and reported as False. Option
' Compare Text makes the = and <> string tests below case-insensitive.
Option Compare Text

Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher
Imports System.Xml
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates

Public Module AnnuaireAMCService
    Private commandlineargs() As String
    Public datereference As String


    Private messagecompletude As String = ""
    Private noreq As Long = 0
    Private messageerreur As String = ""
    Private messagelog As String = ""
    Public initOK As Boolean = False
    ''' <summary>
    ''' Reset to False at the start of every appelAnnuaire2 call and set True only when the user
    ''' chooses to refine after a too-many-results reply, so callers can tell that case apart from
    ''' other False returns.
    ''' </summary>
    Public annuaireAnnulerRecherche As Boolean = False
    ''' <summary>
    ''' Assigned only on the paths that return True and never cleared, so after a False return it
    ''' may still hold an earlier call's entry.
    ''' </summary>
    Public resultat_annuaire As fr.annuaireamc.ws.Resultat
    ''' <summary>
    ''' Fills the declaration from module-level card, contract and organism data plus the two
    ''' practitioner names, so that shared state must be loaded before the call.
    ''' </summary>
    Private Function initTypeMT(ByVal nom_med As String, ByVal prenom_med As String) As Teleservices.ServiceDMT.type_teledeclarerMT


        ' Création du Order Obtenir
        Dim TypeMT As New Teleservices.ServiceDMT.type_teledeclarerMT

        '***********************************************************************************************
        ' Bloc des données vitale porteuse 
        '***********************************************************************************************
        TypeMT.donneesVitale = New Teleservices.ServiceDMT.type_donnees_vitale

        ' Bloc support Vitale (4 champs)
        TypeMT.donneesVitale.carte = New Teleservices.ServiceDMT.type_support_carte
        ' The card nature is T while encoursagrement is 1 or the test-card flag is set, and R
        ' otherwise.
        If (encoursagrement = 1) Or (carte_de_test) Then
            TypeMT.donneesVitale.carte.nature = Teleservices.ServiceDMT.type_nature.T
        Else
            TypeMT.donneesVitale.carte.nature = Teleservices.ServiceDMT.type_nature.R
        End If


        ' Bloc Bénéficiaire
        TypeMT.donneesVitale.beneficiaire = New Teleservices.ServiceDMT.type_beneficiaire
        TypeMT.donneesVitale.beneficiaire.identite = New Teleservices.ServiceDMT.type_identite

        ' Bloc Naissance du Bénéficiaire
        TypeMT.donneesVitale.beneficiaire.identite.dateNaissance = New Teleservices.ServiceDMT.type_naissance
        TypeMT.donneesVitale.beneficiaire.identite.dateNaissance.rang = rang
        ' getDateDMT keeps the first 8 characters and inserts dashes, e.g. "12345678..." gives
        ' "1234-56-78".
        TypeMT.donneesVitale.beneficiaire.identite.dateNaissance.Value = getDateDMT(Date_Naissance)


        ' The certified number block is built only for a beneficiary distinct from the insured.
        ' Because And evaluates both sides, NIR_Beneficiaire must not be Nothing or .Length
        ' throws.
        If ((NIR_Beneficiaire.Length > 0) And (NIR_Beneficiaire <> "") And (NIR_Assure <> NIR_Beneficiaire)) Then
            ' Bloc NIR certifié 
            TypeMT.donneesVitale.beneficiaire.identite.NIRcertifie = New Teleservices.ServiceDMT.type_NIRcertifie
            TypeMT.donneesVitale.beneficiaire.identite.NIRcertifie.Value = NIR_Beneficiaire
            TypeMT.donneesVitale.beneficiaire.identite.NIRcertifie.cle = Cle_NIR_Beneficiaire
            TypeMT.donneesVitale.beneficiaire.identite.NIRcertifie.dateCertification = date_Certification_NIR
        End If

        ' Bloc Nom du bénéficiaire
        TypeMT.donneesVitale.beneficiaire.identite.nomDetaille = New Teleservices.ServiceDMT.type_nomDetaille
        ' Family name and usual name both come from nom_usuel, and the civility is fixed to Item1.
        TypeMT.donneesVitale.beneficiaire.identite.nomDetaille.nomFamille = ServiceCommon.nom_usuel
        TypeMT.donneesVitale.beneficiaire.identite.nomDetaille.nomUsuel = ServiceCommon.nom_usuel
        TypeMT.donneesVitale.beneficiaire.identite.nomDetaille.nomUsage = Nothing
        TypeMT.donneesVitale.beneficiaire.identite.nomDetaille.civilite = Teleservices.ServiceDMT.long_civilite.Item1
        ' The porter flag is "1" only when benec equals 1.
        If structures_publiques_cartevitale.benec = 1 Then
            TypeMT.donneesVitale.beneficiaire.porteur = "1"
        Else
            TypeMT.donneesVitale.beneficiaire.porteur = "0"
        End If


        ' Bloc Contrat AMO 
        TypeMT.donneesVitale.contratAMO = New Teleservices.ServiceDMT.type_contratAMO
        TypeMT.donneesVitale.contratAMO.matriculeAssure = New Teleservices.ServiceDMT.type_NIR_cle_required

        TypeMT.donneesVitale.contratAMO.matriculeAssure.Value = NIR_Assure
        TypeMT.donneesVitale.contratAMO.matriculeAssure.cle = Cle_NIR_Assure

        ' Bloc organisme AMO
        TypeMT.donneesVitale.contratAMO.organismeAMO = New Teleservices.ServiceDMT.type_organisme
        TypeMT.donneesVitale.contratAMO.organismeAMO.codeCaisse = Code_Caisse
        TypeMT.donneesVitale.contratAMO.organismeAMO.codeCentre = Code_Centre
        TypeMT.donneesVitale.contratAMO.organismeAMO.codeRegime = Code_Regime

        ' Bloc Données CPS
        TypeMT.donneesCPS = New Teleservices.ServiceDMT.type_donnees_CPS

        'Bloc porteur
        TypeMT.donneesCPS.porteur = New Teleservices.ServiceDMT.type_porteur
        TypeMT.donneesCPS.porteur.nomPatronymique = nom_med
        TypeMT.donneesCPS.porteur.prenomUsuel = prenom_med

        'Bloc situation exercice
        TypeMT.donneesCPS.porteur.situationExercice = New Teleservices.ServiceDMT.type_situationExercice

        'Bloc Situation facturation
        TypeMT.donneesCPS.porteur.situationExercice.situationFacturation = New Teleservices.ServiceDMT.type_situationFacturation
        TypeMT.donneesCPS.porteur.situationExercice.situationFacturation.identifiantFacturation = New Teleservices.ServiceDMT.type_identifiantType

        TypeMT.donneesCPS.porteur.situationExercice.situationFacturation.identifiantFacturation.Value = identifiant_Type
        TypeMT.donneesCPS.porteur.situationExercice.situationFacturation.identifiantFacturation.cle = cle_Identifiant_Type

        Return TypeMT


    End Function




    ''' <summary>
    ''' Uses index into cbenef and returns without any request when the beneficiary has neither
    ''' complementary data nor insurer entries. The Boolean from appelAnnuaire2 is discarded, so
    ''' callers read resultat_annuaire and annuaireAnnulerRecherche instead.
    ''' </summary>
    Public Sub appelAnnuaireIndex(ByVal index As Integer, ByVal horsTP As Boolean)

        If structures_publiques_cartevitale.VITALE.cbenef(index).nbdonneescomp = 0 And structures_publiques_cartevitale.VITALE.cbenef(index).nbmutuelle = 0 Then
            'Pas d'appel SCOR si rien en tableau
            Exit Sub
        End If
        Dim numero_amc As String = ""
        Dim code_type_convention As String = ""
        'on prend le premier organisme présent dans les données complémentaires
        If structures_publiques_cartevitale.VITALE.cbenef(index).nbdonneescomp > 0 Then
            ' Element 1 is treated as the first entry, and its Fields(0) gives the insurer number.
            numero_amc = structures_publiques_cartevitale.VITALE.cbenef(index).donneescomp(1).Fields(0)
            code_type_convention = ""
        Else
            ' Only insurer entries are present here, so a fixed number is sent.
            numero_amc = "200000002"
            code_type_convention = ""
        End If

        Dim code_csr As String = ""

        appelAnnuaire2(numero_amc, code_type_convention, code_csr, horsTP)
    End Sub
    ''' <summary>
    ''' Splits the input on "#". In each segment longer than two characters, the characters from
    ''' position 3 are one-letter domain codes following a two-character convention code. The result
    ''' is the two-character code when a letter's domain equals the practitioner's or the letter is
    ''' "*". The outer loop never stops, so the last matching or short segment wins. For example,
    ''' with "01AB#02*" and no match for A or B, the result is "02". If nothing matches, the input
    ''' comes back unchanged.
    ''' </summary>
    Public Function getTypeConvPourSpecialite(ByVal qrCodeTypeConv As String) As String
        Dim qrCodeCpy As String
        qrCodeCpy = qrCodeTypeConv

        'Isoler chaque convention
        Dim convSplit() As String
        convSplit = qrCodeTypeConv.Split("#")

        Dim spec As String
        ' The specialty is Fields(13) of the current situation, situcps(situec), implicitly
        ' converted to Short.
        spec = getDomainePS(structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13))
        For c As Integer = 0 To convSplit.Length - 1

            If convSplit(c).Length > 2 Then
                For i As Integer = 3 To convSplit(c).Length
                    Dim current_spec As String
                    current_spec = Mid(convSplit(c), i, 1)

                    If current_spec = "*" Then
                        'Mot passe partout
                        qrCodeCpy = Left(convSplit(c), 2)
                    ElseIf spec = LordeRia.LectQrCode.GetDomaineConventionQrCode(current_spec) Then
                        qrCodeCpy = Left(convSplit(c), 2)
                        Exit For
                    End If
                Next
            Else
                qrCodeCpy = convSplit(c)
            End If
        Next

        Return qrCodeCpy
    End Function
    ''' <summary>
    ''' Returns "CSTE" whenever the third character of Fields(8) in the current situation is "0",
    ''' whatever the specialty. Otherwise the code is mapped: 24 gives "AMI", 1 gives "MEDG", and
    ''' 20, 22, 23, 25 or any unlisted code fall through to "MEDS".
    ''' </summary>
    Public Function getDomainePS(ByVal specialite As Short) As String
        Dim resultat As String
        'Cas de la situation d'exception
        If IIf(Mid(structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(8), 3, 1) = "0", True, False) Then
            resultat = ("CSTE")
            Return resultat
        End If
        Select Case specialite
            Case 24
                resultat = ("AMI")
                Return resultat
            Case 26
                resultat = ("AMM")
                Return resultat
            Case 28
                resultat = ("AMO")
                Return resultat
            Case 29
                resultat = ("AMY")
                Return resultat
            Case 27
                resultat = ("AMP")
                Return resultat
            Case 19
                resultat = ("DENT")
                Return resultat
            Case 1
                resultat = ("MEDG")
                Return resultat
            Case 21
                resultat = ("SAGE")
                Return resultat
            Case 20, 22, 23, 25

        End Select
        resultat = ("MEDS")
        Return resultat
    End Function
    ''' <summary>
    ''' Returns True only after resultat_annuaire is set from a single result or a user choice.
    ''' Every other outcome returns False.
    ''' </summary>
    Public Function appelAnnuaire2(ByVal numero_amc As String,
                               ByVal code_type_convention As String,
                               ByVal code_csr As String, ByVal horsTP As Boolean) As Boolean
        annuaireAnnulerRecherche = False
        interface_entree_generale_librairie.Log("Debut service Annuaire AMC")


        ' CreateDirectory also creates the TLSI parent if it is missing.
        Dim Path_annuaireAMC = My.Application.Info.DirectoryPath & "\TLSI\Reponses_Annuaire_AMC\"

        'check if folder is exist
        If Not (IO.Directory.Exists(Path_annuaireAMC)) Then
            IO.Directory.CreateDirectory(Path_annuaireAMC)
        End If


        Dim annuaireAMC = New fr.annuaireamc.ws.R01ServicesService


        '' Spe 39 alimentation de l'Action MT (DMT)
        Dim Info_PS As String = identifiant_Type & cle_Identifiant_Type
        If moderemplacement = 1 Then
            Dim Info_RPPS As String = identremplace & cleidentremplace
        End If

        ' When getCertificate finds nothing for the service host, two certificates are read over
        ' LDAP. Each is turned into an X509Certificate2 only if data came back.
        If Teleservices.SMTPUtil.getCertificate("ws.annuaireamc.fr", False) Is Nothing Then

            Dim certData1 = Teleservices.CertificateUtil.getDataLDAP("cn=AC SERVICES APPLICATIFS,ou=0002 391722881,o=GIE SESAM-VITALE,c=FR", "userCertificate;binary",
                                                                     "acr-a.annuaire.sesam-vitale.fr")

            If certData1 IsNot Nothing Then
                Dim cert1 As X509Certificate2 = New X509Certificate2(certData1)
            End If

            Dim certData2 = Teleservices.CertificateUtil.getDataLDAP("cn=ACR-A SESAM-VITALE,ou=0002 391722881,o=GIE SESAM-VITALE,c=FR", "userCertificate;binary",
                                                                     "acr-a.annuaire.sesam-vitale.fr")
            If certData2 IsNot Nothing Then
                Dim cert2 As X509Certificate2 = New X509Certificate2(certData2)
            End If

        End If

        Dim store As X509Store

        Dim ClientCertificateAmc As X509Certificate2


        ' Sélectionne TEST AC IGC-SANTE ELEMENTAIRE ORGANISATIONS ou TEST AC IGC-SANTE FORT PERSONNES
        store = New X509Store(StoreName.My, StoreLocation.CurrentUser)
        Try
            store.Open(OpenFlags.ReadOnly)
            Dim col = store.Certificates.Find(X509FindType.FindByTimeValid, DateTime.Now, False)

            For Each cert In col
                If cert.Issuer.Contains("TEST AC IGC-SANTE ELEMENTAIRE ORGANISATIONS") Then

                    For Each extension_ As X509Extension In cert.Extensions
                        ' This OID is the key usage extension, which is why the cast to
                        ' X509KeyUsageExtension holds, and only certificates allowing
                        ' DigitalSignature are taken.
                        If extension_.Oid.Value = "2.5.29.15" Then
                            Dim usages = CType(extension_, X509KeyUsageExtension).KeyUsages

                            If usages.HasFlag(X509KeyUsageFlags.DigitalSignature) Then
                                ClientCertificateAmc = cert
                                Exit For
                            End If
                        End If
                    Next
                End If

                If cert.Issuer.Contains("TEST AC IGC-SANTE FORT PERSONNES") Then

                    For Each extension_ As X509Extension In cert.Extensions
                        If extension_.Oid.Value = "2.5.29.15" Then
                            Dim usages = CType(extension_, X509KeyUsageExtension).KeyUsages

                            If usages.HasFlag(X509KeyUsageFlags.DigitalSignature) Then
                                ClientCertificateAmc = cert

                                Exit For
                            End If
                        End If
                    Next
                End If


                Dim name = cert.SubjectName.Name
            Next
        Catch ex As Exception

        Finally
            store.Close()
        End Try

        ' These settings are process-wide: TLS 1.2 is forced and a Nothing callback restores
        ' default server certificate validation for every later connection.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ServicePointManager.ServerCertificateValidationCallback = Nothing
        ServicePointManager.Expect100Continue = True
        ' With no usable client certificate, no request is made and nothing is logged.
        If ClientCertificateAmc Is Nothing Then
            Return False
        End If
        Dim tcoll = New X509Certificate2Collection
        tcoll.Add(ClientCertificateAmc)
        ' Attaching the certificate to the proxy lets it authenticate the client during the TLS
        ' handshake.
        annuaireAMC.ClientCertificates.Add(ClientCertificateAmc)


        Dim myAnnuaireMessageInspector = New AnnuaireMessageInspector()

        Dim MonInputData = New fr.annuaireamc.ws.InputData
        ' The minor version is padded to two digits, so 3.5 becomes "3.05".
        Dim versionApplication As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")

        MonInputData.requete = New fr.annuaireamc.ws.Requete
        MonInputData.requete.version = "R01"
        ' The request time is a 14-digit year-to-second timestamp.
        MonInputData.requete.date_demande = DateTime.Now.ToString("yyyyMMddHHmmss")
        MonInputData.requete.editeur = nomEditeur
        MonInputData.requete.logiciel = nomApplication
        MonInputData.requete.version_logiciel = versionApplication

        MonInputData.adressage = New fr.annuaireamc.ws.Adressage
        MonInputData.adressage.numero_amc = numero_amc
        MonInputData.adressage.code_type_convention = code_type_convention
        MonInputData.adressage.code_csr = code_csr
        ' The domain uses the same Fields(13) specialty as getTypeConvPourSpecialite, so
        ' situcps(situec) must exist.
        MonInputData.adressage.domaine_conventionnel = getDomainePS(structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13))
        ' horsTP selects service code FHP, otherwise FTP.
        If horsTP Then
            MonInputData.adressage.code_service = "FHP"
        Else
            MonInputData.adressage.code_service = "FTP"
        End If
        MonInputData.adressage.code_norme_service = "DRE"
        MonInputData.adressage.version_norme_service = "V1.0"
        MonInputData.typage = New fr.annuaireamc.ws.Typage
        MonInputData.typage.type_adresse = New String() {"MEL"}

        Try

            Try
                ' The request is written before the call, overwriting the previous file, so it
                ' stays available even when search fails.
                exporterVersLog(Application.StartupPath + "/TLSI/AnnuaireAMCRequest.xml", MonInputData, GetType(fr.annuaireamc.ws.InputData), Nothing)
                Dim ResultatOuputData As fr.annuaireamc.ws.OutputData
                ResultatOuputData = annuaireAMC.search(MonInputData)

                SerializeToFile(Application.StartupPath + "/TLSI/AnnuaireResponse.xml", ResultatOuputData,
                                        "https://qualiflps.services-ps.ameli.fr/lps")


                ' Return code 9 and a declined refine prompt both fall through to the log line and
                ' then to the final Return False.
                If ResultatOuputData.etat_demande.code_retour = 9 Then

                ElseIf ResultatOuputData.etat_demande.code_retour = 3 Then
                    'Demande affinage de la recherche
                    If MsgBox("Trop de résultats, souhaitez vous affiner vos critères de recherche ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        annuaireAnnulerRecherche = True
                        Return False
                    End If
                ElseIf (ResultatOuputData.resultats.Length = 0) Then
                    'Impossible d'avancer sur la convention DMT 0 résultat en retour Annuaire AMC. 
                    Return False
                ElseIf ResultatOuputData.resultats.Length = 1 And DeclareCS32.GetPrivateProfileInt("general",
                                            "afficheconventionunique", 0, tcecini) = 0 Then
                    resultat_annuaire = ResultatOuputData.resultats(0)
                    Return True
                Else
                    'ResultatOuputData.resultats avec + 1 résultat
                    Dim fm_choixconvention = New choixconvention
                    ' The form is shown so its list can be filled, hidden, then reopened modally.
                    ' ShowDialog blocks until the user closes it.
                    fm_choixconvention.Show()
                    fm_choixconvention.windicechoixcomp = 0
                    fm_choixconvention.wcontchoixcomp = ""
                    res = fm_choixconvention.remplirlistecompDeResultats(ResultatOuputData.resultats, fm_choixconvention, fm_choixconvention.lv1, "")
                    fm_choixconvention.Visible = False
                    fm_choixconvention.ShowDialog()
                    Dim monrous = fm_choixconvention.wcontchoixcomp
                    ' windicechoixcomp is read as 1-based. If the dialog leaves it at 0, index -1
                    ' throws, and the general handler below logs it and returns False.
                    resultat_annuaire = ResultatOuputData.resultats(fm_choixconvention.windicechoixcomp - 1)

                    Return True
                End If

                interface_entree_generale_librairie.Log("Fin service Annuaire OK")
            Catch ex As FaultException
                ' FaultException derives from CommunicationException, so this inner handler must
                ' catch service faults before the outer CommunicationException handler does. The
                ' fault text is appended to FisiAnnuaireAMC.log.
                Dim msg As String = ""
                GetMessageFault(ex, msg)

                My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/TLSI/FisiAnnuaireAMC.log", msg, True)
                Return False
            End Try
        Catch ex As CommunicationObjectAbortedException
            Return False
        Catch ex As CommunicationException

            Dim messageerreur = ex.Message
            Dim p As New NetworkInformation.Ping
            Try
                If p.Send("google.fr", 500).Status <> 0 Then
                    messageerreur = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch exc As Exception
                messageerreur = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try
            ' The line carries the national CPS identifier and is appended without a line break.
            Dim msgtemp As String = Date.Now.ToLongDateString & ": cps = " & id_National & " : erreur = " & messageerreur
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/TLSI/FisiDMT.log", msgtemp, True)
            Return False
        Catch ex As Exception

            Dim msgtemp As String
            ' Any other error is logged as a semicolon-separated line ending in CR LF.
            msgtemp = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";" & "ERR" & ";" & ex.Message & CStr(Chr(13)) & CStr(Chr(10))

            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "/TLSI/FisiDMT.log", msgtemp, True)
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes the object as XML into the file (replaced), with the given namespaces when there are.
    ''' </summary>
    Private Sub exporterVersLog(ByVal fichier As String, ByVal objet As Object, ByVal typeObjet As Type, ByVal espaces As Xml.Serialization.XmlSerializerNamespaces)
        ' False makes the StreamWriter overwrite the file, and Using closes it even when
        ' serialization throws.
        Using flux As New StreamWriter(fichier, False)
            Dim serialiseur As New Xml.Serialization.XmlSerializer(typeObjet)
            If espaces Is Nothing Then serialiseur.Serialize(flux, objet) Else serialiseur.Serialize(flux, objet, espaces)
        End Using
    End Sub

    ''' <summary>
    ''' The untyped parameter is an Object, so Substring and Insert are late-bound. The value needs
    ''' at least 8 characters, or Substring throws.
    ''' </summary>
    Private Function getDateDMT(ByVal dateNaissance) As String
        Return dateNaissance.Substring(0, 8).insert(4, "-").insert(7, "-")
    End Function

    ''' <summary>
    ''' Loads the given response file, or DMTResponse.xml in TLSI when none is given. It walks the
    ''' children of the first SI_INFOMT element found anywhere in the document, matching element
    ''' names after ToUpper.
    ''' </summary>
    Public Sub handle_Annuaire_response(Optional ByVal path_reponse As String = Nothing)
        Dim xmlDoc As New XmlDocument

        ' Under Option Compare Text, Nothing and "" compare equal, so an empty path also loads the
        ' default file.
        If path_reponse <> Nothing Then
            xmlDoc.Load(path_reponse)

        Else
            xmlDoc.Load(My.Application.Info.DirectoryPath & "\TLSI\DMTResponse.xml")

        End If

        Dim si_Information As XmlNode
        ' If no SI_INFOMT element exists, this is Nothing and the loop below throws.
        si_Information = xmlDoc.DocumentElement.GetElementsByTagName("SI_INFOMT")(0)


        For Each Noeud As XmlNode In si_Information.ChildNodes
            Dim Nom_Noeud As String = Noeud.LocalName.ToUpper()

            Select Case Nom_Noeud
                Case "DECLARATION"
                    For Each info_decl As XmlNode In Noeud.ChildNodes
                        Dim info_declaration = info_decl.LocalName.ToUpper()

                        Select Case info_declaration
                            Case "ORGANISME"
                                For Each infoOrganisme As XmlNode In info_decl.ChildNodes
                                    Dim infoOrganisme2 = infoOrganisme.LocalName.ToUpper()

                                    Select Case infoOrganisme2
                                        Case "GRANDREGIME"

                                        Case "ORGANISME"

                                        Case "NOM"

                                    End Select
                                Next
                            Case "DATENAI"

                        End Select
                    Next
                Case "TEMPS"



            End Select

        Next



    End Sub
End Module

''' <summary>
''' Endpoint behavior that registers itself as a client message inspector. Before sending, it
''' rebuilds the request without its SOAP header and saves copies to disk. After a reply, it saves
''' the reply.
''' </summary>
Public Class AnnuaireMessageInspector
    Implements IClientMessageInspector, IEndpointBehavior

    Public RequestMessage As String

    Public ResponseMessage As String

    Public Sub ApplyClientBehavior(ByVal endpoint As ServiceEndpoint, ByVal clientRuntime As ClientRuntime) Implements IEndpointBehavior.ApplyClientBehavior
        ' Adding Me to the client runtime is what makes BeforeSendRequest and AfterReceiveReply
        ' run for that endpoint.
        clientRuntime.MessageInspectors.Add(Me)
        Return
    End Sub

    Public Sub ApplyDispatchBehavior(ByVal endpoint As ServiceEndpoint, ByVal endpointDispatcher As EndpointDispatcher) Implements IEndpointBehavior.ApplyDispatchBehavior
        Return
    End Sub

    Public Sub Validate(ByVal endpoint As ServiceEndpoint) Implements IEndpointBehavior.Validate
        Return
    End Sub

    Public Sub AfterReceiveReply(ByRef reply As System.ServiceModel.Channels.Message, ByVal correlationState As Object) Implements IClientMessageInspector.AfterReceiveReply

        ' The reply is parsed from its ToString form and saved, overwriting the previous file on
        ' each call.
        Dim xmlRec As XDocument = XDocument.Parse(reply.ToString())

        xmlRec.Save(Application.StartupPath + "/TLSI/MessageSOAPRecu.xml")
    End Sub

    Public Function BeforeSendRequest(ByRef request As System.ServiceModel.Channels.Message, ByVal channel As IClientChannel) As Object Implements IClientMessageInspector.BeforeSendRequest

        ' Clearing the headers still leaves an empty Header element in the serialized envelope.
        ' First then removes it, and it throws if the message has no SOAP 1.2 Header element.
        request.Headers.Clear()
        Dim My_XDOC As XDocument = XDocument.Parse(request.ToString())
        Dim ns As XNamespace = "http://www.w3.org/2003/05/soap-envelope"
        Dim queryNode = My_XDOC.Descendants(ns + "Header").First()

        queryNode.Remove()

        Dim memoryStream As MemoryStream = New MemoryStream()

        ' The envelope is saved without formatting so no whitespace is added to the body that is
        ' sent.
        My_XDOC.Save(memoryStream, SaveOptions.DisableFormatting)
        My_XDOC.Save(Application.StartupPath + "/TLSI/MessageSOAPEnvoyeComplet.xml")

        ' The stream must be rewound, or the reader would start at its end and find no envelope.
        memoryStream.Position = 0
        Dim xmlReader As XmlReader = XmlReader.Create(memoryStream)
        ' The rebuilt message keeps the original SOAP version and allows headers of any size up to
        ' Int32.MaxValue.
        request = System.ServiceModel.Channels.Message.CreateMessage(xmlReader, Int32.MaxValue, request.Version)

        Me.RequestMessage = request.ToString()

        Dim xmlDoc As XDocument = XDocument.Parse(Me.RequestMessage)
        xmlDoc.Save(Application.StartupPath + "/TLSI/MessageSOAPEnvoye.xml")

        ' Returning Nothing makes the correlationState given to AfterReceiveReply Nothing.
        Return Nothing
    End Function

    Public Sub AddBindingParameters(ByVal endpoint As ServiceEndpoint, ByVal bindingParameters As BindingParameterCollection) Implements IEndpointBehavior.AddBindingParameters
    End Sub

End Class
