Option Compare Text

Imports System.ServiceModel.Security
Imports System.Xml
Imports Teleservices.ServiceICIR
Imports Teleservices.ServiceIDIR
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel
Imports System.Text.RegularExpressions
Imports DMPLibrary.Tools

Public Module INSservice

    ''' <summary>
    ''' Target for marshalling callbacks: when not Nothing, callbacks run through its Invoke on that
    ''' form's thread, otherwise they are called directly. verifierINS and interrogerINS overwrite
    ''' it with their own frmSync argument on every call, including with Nothing.
    ''' </summary>
    Public frmSync As System.Windows.Forms.Form
    ''' <summary>
    ''' Outcome of the last lookup or verification. handle_INS_response, handle_INS_response_verif
    ''' and gereErreur each replace it with a new instance; code holds the reply code, with "00"
    ''' treated as success, and ins_histo(0) is reserved for the active identifier.
    ''' </summary>
    Public ins_assure As INDIVIDU_INS
    ''' <summary>
    ''' True selects the card-based search in interrogerINS and is passed to
    ''' common_service_initialization; False selects the traits search built from insBENEC. getLog
    ''' also reports it as the access type.
    ''' </summary>
    Public useVitale As Boolean
    ''' <summary>
    ''' When True, both interrogerINS and verifierINS skip the same-day cached reply and always call
    ''' the service.
    ''' </summary>
    Public forcerAppelDuService As Boolean = False
    ''' <summary>
    ''' Identity document type from the DMP identity status, copied into ins_assure.TypeValidation
    ''' after each parse. interrogerINS resets it to "" at the start and clears it again for card
    ''' searches made with dialogs.
    ''' </summary>
    Public typeDocumentIdentite As String = ""
    ''' <summary>
    ''' Identity traits for the search without card. interrogerINS rewrites its DateNaissance,
    ''' Prenom and LieuNaissance while building requests, so afterwards it no longer holds what the
    ''' caller set. afficheResultINS reads its DateNaissance, Prenom(0) and NomNaissance, so it must
    ''' be set even for card searches.
    ''' </summary>
    Public insBENEC As ServiceICIR.TraitsDIdentite1
    ''' <summary>
    ''' Individual sent to the verification service. If its identifier is empty, verifierINS fills
    ''' it with NIR_Assure and its key before sending.
    ''' </summary>
    Public ins_verif As ServiceIDIR.Individu
    ''' <summary>
    ''' Uppercase letter groups separated by an apostrophe or a space, with up to two hyphens
    ''' between groups. Regex matching stays case-sensitive whatever Option Compare says.
    ''' </summary>
    Public regexNom As Regex = New Regex("(('?[A-Z]+('| )?)*-{0,2}([A-Z]+('| )?)*)*")
    ''' <summary>
    ''' First names taken from insBENEC.Prenom; the traits search sends one request per entry, the
    ''' last request carrying all names joined with spaces.
    ''' </summary>
    Public prenoms() As String
    ''' <summary>
    ''' Patient number in the local base; it keys the DMP status updates, log lines and identity
    ''' lookups in this module. integrerFluxIdentite clears it.
    ''' </summary>
    Public numPatientBase As String
    Public nom_Usuel As String
    Public nom_Famille As String
    Public prenom_Beneficiaire As String
    Public niveauconfiance As Integer = 1
    ''' <summary>
    ''' When True, service failures are also written to TLSI\INSResponse.xml as an &lt;errors&gt;
    ''' document with code and message elements, overwriting the reply file.
    ''' </summary>
    Public directCall As Boolean
    Private commandlineargs() As String

    Private messagecompletude As String = ""
    Private noreq As Long = 0
    Private messageerreur As String = ""
    Private messagelog As String = ""

    Dim loadingform As Boolean = True
    Public datereference As String
    ''' <summary>
    ''' Result of a verification made with verificationSansMajINS: reset to False at the start of
    ''' verifierINS and set True only by handle_INS_response_verif when the reply code is "00".
    ''' </summary>
    Public retourOK As Boolean = False

    ''' <summary>
    ''' Mode flags: verificationSeulementSansInterface skips forms and most popups and makes
    ''' gereErreur do nothing; verificationMiSeulementSansInterface sends headless verification
    ''' results through afficheResultINS_verif; verificationSansMajINS skips the initial DMP
    ''' verification setup and limits the outcome to retourOK and the error flag;
    ''' verificationAutomatiqueSansClic repeats traits searches without, then with, the birthplace
    ''' and routes errors to callback_Erreur_INS_automatique; verificationSansBesoinINS lets
    ''' verification go on without any identifier.
    ''' </summary>
    Public verificationMiSeulementSansInterface As Boolean = False
    Public verificationSeulementSansInterface As Boolean = False
    Public verificationSansMajINS As Boolean = False
    Public verificationAutomatiqueSansClic As Boolean = False
    Public forcerFichierKo As Boolean = False
    Public forcerFichierOk As Boolean = False
    Public verificationSansBesoinINS As Boolean = False
    ''' <summary>
    ''' Receives the error text instead of a popup when verificationAutomatiqueSansClic is set;
    ''' afficheResultINS passes fixed texts for codes "01" and "02" and the reply label for any
    ''' other failure.
    ''' </summary>
    Public callback_Erreur_INS_automatique As Structures_publiques_services.StringCallbackMethode = Nothing

    Public Event adr_exit()

    ''' <summary>
    ''' Builds the beneficiary for the card search from the ServiceCommon globals (birth date, rank,
    ''' NIRs); interrogerINS calls it once with the birth name and possibly again with the usual
    ''' name.
    ''' </summary>
    Public Function Create_beneficiaireINS(nom_naissance As String) As ServiceICIR.Beneficiaire
        Dim beneficiaire As ServiceICIR.Beneficiaire = New ServiceICIR.Beneficiaire()
        beneficiaire.NomNaissance = nom_naissance
        ' An empty name becomes Nothing rather than an empty string in the request.
        If beneficiaire.NomNaissance = "" Then
            beneficiaire.NomNaissance = Nothing
        End If
        beneficiaire.DateNaissance = ServiceCommon.GetDateText_YYYY_MM_DD_FromXMLDate(ServiceCommon.Date_Naissance)
        beneficiaire.RangNaissance = ServiceCommon.rang
        ' The beneficiary's own identifier is sent only when one is known; the insured person's
        ' MatriculeOD is always set, even if empty.
        If ServiceCommon.NIR_Beneficiaire.Length > 0 Then
            beneficiaire.MatriculeIndividu = New ServiceICIR.Matricule()
            beneficiaire.MatriculeIndividu.NumIdentifiant = ServiceCommon.NIR_Beneficiaire
        End If
        beneficiaire.MatriculeOD = New ServiceICIR.Matricule()
        beneficiaire.MatriculeOD.NumIdentifiant = ServiceCommon.NIR_Assure
        Return beneficiaire
    End Function

    ''' <summary>
    ''' Appends one getLog line to the INS log file in the patient software folder.
    ''' </summary>
    Public Sub logMessageSimpleDALNERIA_INS(typeRequete As String, resultat As String)
        ' Only the file is created here, not the TLSI folder, so that folder must already exist;
        ' logMessageSimpleDALNERIA_INS_HISTO does create it.
        If Not System.IO.File.Exists(Teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/DalneriaINS.log") Then
            System.IO.File.Create(Teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/DalneriaINS.log").Close()
        End If
        Dim messlog As String = getLog(typeRequete, resultat)
        My.Computer.FileSystem.WriteAllText(Teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/DalneriaINS.log", messlog, True)
    End Sub

    ''' <summary>
    ''' Builds one semicolon-separated log line: timestamp to hundredths of a second, the word
    ''' REQUETE, request type, result, practitioner id, patient number and the access mode derived
    ''' from useVitale. A non-empty request XML is appended with its line breaks turned into "__" so
    ''' the entry stays on one line; the line ends with ";" and a newline.
    ''' </summary>
    Public Function getLog(typeRequete As String, resultat As String, Optional requete As String = "") As String

        Dim acces = ""
        If useVitale Then
            acces = "VIA CARTE VITALE"
        Else
            acces = "VIA BASE PATIENTS SANS CARTE VITALE"
        End If
        getLog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") + ";" + "REQUETE" + ";" + typeRequete + ";" + resultat & ";" + "PRATICIEN:" & id_National + ";" + "PATIENT:" & numPatientBase + ";" + "TYPE D'ACCES:" + acces
        If requete.Length > 0 Then
            getLog = getLog + ";" + "REQUETE INS:" + requete.Replace(vbNewLine, "__")
        End If
        getLog = getLog + ";" & vbNewLine
    End Function

    ''' <summary>
    ''' donnPat is ByRef: when new_statut is given, the caller's birth name, first names and
    ''' numeroimm are overwritten with its values, numeroimm only when its history holds at least
    ''' one entry.
    ''' </summary>
    Public Sub logMessageSimpleDALNERIA_INS_HISTO(ByRef donnPat As structures_publiques_cartevitale.donnpatass, message As String, Optional new_statut As INDIVIDU_INS = Nothing)
        If Not System.IO.Directory.Exists(teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/") Then
            System.IO.Directory.CreateDirectory(teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/")
        End If

        If Not System.IO.File.Exists(teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/DalneriaINS_HISTO.log") Then
            System.IO.File.Create(teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/DalneriaINS_HISTO.log").Close()
        End If

        If new_statut IsNot Nothing Then
            donnPat.nomNaissance = new_statut.nom_naissance
            donnPat.prenom = new_statut.prenoms
            If new_statut.ins_histo.Count > 0 Then
                donnPat.numeroimm = new_statut.ins_histo(0).num_identifiant
            End If
        End If

        ' The INS written is numeroimm followed by the key computed by getCleNir from it.
        Dim messlog As String = DateTime.Now.ToString() & " ; " & "PRATICIEN : " & id_National & " ; " & "NOM PATIENT : " & donnPat.nomNaissance & " ; " & "PRENOM PATIENT : " & donnPat.prenom & " ; " & "INS PATIENT : " & donnPat.numeroimm & fonctionsCommunes.getCleNir(donnPat.numeroimm) & " ; " & "ID : " & donnPat.identPatient & " ; " & message & vbNewLine
        My.Computer.FileSystem.WriteAllText(teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/DalneriaINS_HISTO.log", messlog, True)
    End Sub

    ''' <summary>
    ''' Checks whether pr1 equals a leading run of the space-separated names, hyphens counted as
    ''' spaces and case ignored. Prefixes grow one name at a time: for pr1 "Jean-Pierre" and list
    ''' "JEAN PIERRE MARIE", "JEAN" fails and "JEAN PIERRE" matches, giving True; "PIERRE" alone
    ''' would give False because every prefix starts at the first name.
    ''' </summary>
    Public Function Prenom1Ok(ByVal pr1 As String, ByVal listePrenoms As String) As Boolean
        Dim found As Boolean = False
        Dim pr1Test As String = pr1.Replace("-", " ").ToUpper
        Dim tabprenoms() = listePrenoms.Split(" "c)
        Dim prenomsCumules As String = ""
        For ip As Integer = 0 To tabprenoms.Length - 1
            If prenomsCumules.Length > 0 Then prenomsCumules += " "
            prenomsCumules += tabprenoms(ip)
            If pr1Test = prenomsCumules.Replace("-", " ").ToUpper() Then
                found = True
                Exit For
            End If
        Next

        Return found
    End Function


    'verifier l'individu par rapport au service
    Public Sub verifierINS(Optional ByVal methode As Structures_publiques_services.BasicCallbackMethode = Nothing, Optional frmSync As System.Windows.Forms.Form = Nothing, Optional ByVal bar As System.Windows.Forms.ProgressBar = Nothing)
        ' Verifies ins_verif against the service. retourOK starts False so that any early exit or
        ' failure leaves it False; only handle_INS_response_verif sets it True.
        retourOK = False
        Try
            INSservice.frmSync = frmSync
            Dim withprogress As Boolean = (bar IsNot Nothing)
            Dim path As String = My.Application.Info.DirectoryPath & "\TLSI\Reponses_INS\"
            If Not System.IO.Directory.Exists(path) Then System.IO.Directory.CreateDirectory(path)
            Dim directoryInfo As New System.IO.DirectoryInfo(path)

            ' Replies last written before midnight today are deleted, so the cache folder only
            ' holds same-day replies and a cached answer is reused for at most the rest of the
            ' day.
            For Each file As IO.FileInfo In directoryInfo.GetFiles()
                If (file.LastWriteTime.CompareTo(DateTime.Today) < 0) Then
                    file.Delete()
                End If
            Next
            Dim dateDuJour As Date = ServiceCommon.GetDateText_YYYY_MM_DD_From_DD_MM_YYYY(System.DateTime.Now)
            ' Today's date as eight digits, year then month then day, used as the last part of the
            ' cache file name.
            Dim dateduJourAffichable As String = Format(Year(dateDuJour), "0000") & Format(Month(dateDuJour), "00") & Format(dateDuJour.Day, "00")
            ' Unless verificationSansMajINS is set, the patient's verification state is
            ' initialized in the DMP store before anything is sent.
            If Not verificationSansMajINS Then
                teleservices_lib_dmp.initVerifPatientINS(numPatientBase)
            End If
            ' The cache file name joins the verified identifier, the XML form of the birth date,
            ' the birth rank and today's date, so a second verification of the same person on the
            ' same day finds the stored reply.
            Dim iDChaine As String = ins_verif.INSFourni.IdIndividu.NumIdentifiant & accesAdr.getXMLDateFromText(ServiceCommon.Date_Naissance, False) & ServiceCommon.rang & dateduJourAffichable
            Dim doc As XmlDocument = New XmlDocument()
            Dim fichResInsAvecVitale As String = path & iDChaine & ".xml"
            If withprogress Then bar.Value = 40

            'on teste si la verification a deja ete faite aujourd'hui. Si oui, on retourne la rep correspondant
            If Not forcerAppelDuService Then
                Try
                    If IO.File.Exists(fichResInsAvecVitale) Then
                        If withprogress Then bar.Value = 50
                        doc.Load(fichResInsAvecVitale)
                        Dim nodes = doc.GetElementsByTagName("Temps", "urn:ir:si_infomt")
                        If nodes.Count = 0 Then
                            nodes = doc.GetElementsByTagName("Temps", "urn:ir:si_infomt")
                        End If

                        ' The cached reply is reused only if its Temps element, read as a date, is
                        ' today or later; it is then copied over INSResponse.xml and the method
                        ' returns with statutIMT_exec set, without parsing it, so ins_assure and
                        ' retourOK are not updated on this path.
                        If nodes.Count > 0 Then
                            Dim tempsRep As Date = nodes(0).InnerText
                            If (DateDiff(DateInterval.Day, System.DateTime.Today, tempsRep) >= 0) Then
                                If withprogress Then bar.Value = 80
                                doc.Save(String.Concat(System.Windows.Forms.Application.StartupPath, "/TLSI/INSResponse.xml"))
                                If withprogress Then bar.Value = 100
                                statutIMT_exec = statutIMTType.MédecinTrouvé
                                Exit Sub
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' A failure reading the cache is only logged; execution continues to the live
                    ' request.
                    Dim str As String
                    If ex.InnerException Is Nothing Then
                        str = "exception dans appeler INS : " & ex.Message & " " & ex.StackTrace
                    Else
                        str = "exception dans appeler INS : " & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
                    End If
                    CommonServices.Log(str)
                End Try
            End If
            'si pas de reponse enregistrée on lance le process normal
            'Envoi de la demande d'identité
            Dim service As ServiceIDIR.DIRServiceClient
            ' The client uses the binding from LiaisonTeleservice for the AdresseLPS address.
            service = New ServiceIDIR.DIRServiceClient(LiaisonTeleservice(AdresseLPS()), New EndpointAddress(AdresseLPS()))
            ' A one-element assertion array holding a fresh AssertionType is passed with the
            ' request.
            Dim assertions(0) As ServiceIDIR.AssertionType
            assertions(0) = New ServiceIDIR.AssertionType()

            Dim normNumserie As String = ""
            ' If numserie is not set, normNumserie stays empty and the PadLeft in the
            ' initialization call sends twelve zeros.
            Dim id_exec As String = identifiant_Type + cle_Identifiant_Type
            If numserie <> Nothing Then
                normNumserie = numserie.ToString.TrimStart("0").PadLeft(12, "0")
            End If
            ' In replacement mode the replaced practitioner's identifier and key are used, except
            ' for IXRANIX.
            If nomApplication <> "IXRANIX" AndAlso moderemplacement = 1 Then
                id_exec = identremplace & cleidentremplace
            End If
            'Ici C'est le numero de carte vitale qui est utilisé
            Dim Init As Boolean = common_service_initialization(useVitale, id_exec, Code_specialite, type_Id_National & id_National, normNumserie.PadLeft(12, "0"), compteur,
                                                                G_resCPS, G_resVitale, service.Endpoint, "", "")

            If Not Init Then
                Exit Sub
            Else
                If withprogress Then bar.Value = 50
                Dim lps As ContexteLPS
                ' May be Nothing for an application name createCustomContexteLPS does not handle;
                ' it is passed into the request unchanged.
                lps = createCustomContexteLPS()
                If withprogress Then bar.Value = 60
                Dim bam As ContexteBAM = Nothing
                Try
                    ' For verification the coverage built by Create_Bam is replaced by an empty
                    ' Couverture.
                    bam = Create_Bam(type_Id_National & id_National, False)
                    bam.COUVERTURE = New Couverture()

                    ' With no stored identifier, the insured person's NIR and key are sent; if
                    ' that is empty too and an identifier is required, the user is told (unless
                    ' headless) and the method ends.
                    If ins_verif.INSFourni.IdIndividu.NumIdentifiant = "" Then
                        ins_verif.INSFourni.IdIndividu.NumIdentifiant = NIR_Assure
                        ins_verif.INSFourni.IdIndividu.Cle = Cle_NIR_Assure
                        If ins_verif.INSFourni.IdIndividu.NumIdentifiant = "" And Not verificationSansBesoinINS Then
                            If Not verificationSeulementSansInterface Then teleservices_librairie.afficherPopUp("Aucun INS stocké pour le patient séléctionné")
                            CommonServices.Log("Aucun INS stocké pour le patient séléctionné")
                            Exit Sub
                        End If
                    End If
                    Dim valider = True
                    ' The form is created even in headless mode, where it is not shown, valider
                    ' stays True and its fichierINS is not read.
                    Dim frm As Form_INS = New Form_INS(Nothing, "verification", ins_verif)
                    If Not verificationSeulementSansInterface Then
                        frm.ShowDialog()
                        valider = IIf(frm.DialogResult = DialogResult.OK, True, False)
                    End If
                    If valider Then 'gestion de la confirm
                        Dim serv_De_Test As Boolean = False
                        ' A reply file chosen in the form replaces the live call: it is copied
                        ' over INSResponse.xml and parsed instead.
                        If Not verificationSeulementSansInterface Then
                            If frm.fichierINS.Length > 0 Then
                                serv_De_Test = True
                            End If
                        End If
                        If serv_De_Test Then
                            Dim doc_ins_test As XmlDocument = New XmlDocument()
                            doc_ins_test.Load(frm.fichierINS)
                            If (doc_ins_test.DocumentElement.Name.Contains("Envelope")) Then
                                Try
                                    ' le fichier d'INS (Test) est une enveloppe SOAP : on le reconstruit
                                    Dim newcontentINS As String = doc_ins_test.DocumentElement.FirstChild.InnerXml
                                    ' The envelope's first child is taken as the body, its
                                    ' ns1:/ns2: prefixes are stripped and it is wrapped in a
                                    ' response root, so the file, saved back over the chosen one,
                                    ' parses like a serialized service reply. Any failure is only
                                    ' logged and the file is used as it is.
                                    newcontentINS = newcontentINS.Replace("ns1:", "")
                                    newcontentINS = newcontentINS.Replace("ns2:", "")
                                    Dim newXmlFile As String = "<rechercherInsAvecTraitsIdentiteResponse xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd = ""http://www.w3.org/2001/XMLSchema"" xmlns=""https://qualiflps.services-ps.ameli.fr/lps"">"
                                    newXmlFile &= vbCrLf & newcontentINS
                                    newXmlFile &= vbCrLf & "</rechercherInsAvecTraitsIdentiteResponse>"
                                    StreamUtil.ExporterDataDansFichier(System.Text.Encoding.UTF8.GetBytes(newXmlFile), frm.fichierINS)
                                Catch excDoc As Exception
                                    OutilsCommunication.Log("verifierNirINSRecu erreur 2 " & excDoc.Message)
                                End Try
                            End If
                            System.IO.File.Copy(frm.fichierINS,
                                                System.Windows.Forms.Application.StartupPath & "/TLSI/INSResponse.xml",
                                                True)
                            handle_INS_response_verif()
                        Else
                            Dim request4 As ServiceIDIR.Requete = New ServiceIDIR.Requete()
                            request4.IndividuVerifie = ins_verif
                            Dim verif As ServiceIDIR.verifierInsAvecTraitsIdentite = New ServiceIDIR.verifierInsAvecTraitsIdentite(assertions, lps, ServiceCommon.CreateMessageID(), bam, request4)
                            ' The request is saved to testINS.xml before sending; the reply goes
                            ' to INSResponse.xml, which handle_INS_response_verif reads, and to
                            ' the daily cache file.
                            ServiceCommon.SerializeToFile(System.Windows.Forms.Application.StartupPath & "/TLSI/testINS.xml", verif, "https://qualiflps.services-ps.ameli.fr/lps")

                            Dim repverif As ServiceIDIR.verifierInsAvecTraitsIdentiteResponse = service.verifierInsAvecTraitsIdentite(verif)
                            ServiceCommon.SerializeToFile(System.Windows.Forms.Application.StartupPath & "/TLSI/INSResponse.xml", repverif, "https://qualiflps.services-ps.ameli.fr/lps")
                            ' on sauvegarde la reponse
                            ServiceCommon.SerializeToFile(fichResInsAvecVitale, repverif, "https://qualiflps.services-ps.ameli.fr/lps")
                            handle_INS_response_verif()
                        End If
                    Else
                        'exectution annulée
                        Exit Sub
                    End If
                    If withprogress Then bar.Value = 100
                    ' In headless mode, unless verificationMiSeulementSansInterface is set, the
                    ' callback runs whatever the code; otherwise afficheResultINS_verif runs it
                    ' only when the code is not "00".
                    If verificationSeulementSansInterface And Not verificationMiSeulementSansInterface Then
                        If methode <> Nothing Then
                            If frmSync Is Nothing Then
                                methode()
                            Else
                                frmSync.Invoke(methode)
                            End If
                        End If
                    Else
                        afficheResultINS_verif(methode)
                    End If
                Catch faultException As System.ServiceModel.FaultException
                    ' GetMessageFault fills code through its ByRef argument. With directCall the
                    ' error goes only to the errors file; otherwise gereErreur shows it with that
                    ' code.
                    Dim code = ""
                    Dim messageErreurSoap = ServiceCommon.GetMessageFault(faultException, code)
                    logMessageSimpleDALNERIA_INS("VERIFICATION", "Erreur : " & messageErreurSoap)
                    If directCall Then
                        Dim encoding As New System.Text.UTF8Encoding(True)
                        ' File number 98 is opened for Output, which replaces any previous
                        ' INSResponse.xml; code and message are XML-escaped before writing.
                        FileOpen(98, System.Windows.Forms.Application.StartupPath & "\TLSI\INSResponse.xml", OpenMode.Output)
                        PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                        PrintLine(98, "<errors>")
                        PrintLine(98, "     <error>")
                        PrintLine(98, "         <code>" & System.Security.SecurityElement.Escape(code) & "</code>")
                        PrintLine(98, "         <message>" & System.Security.SecurityElement.Escape(messageErreurSoap) & "</message>")
                        PrintLine(98, "     </error>")
                        PrintLine(98, "</errors>")
                        FileClose(98)
                    Else
                        gereErreur(messageErreurSoap, code)
                    End If
                    Exit Sub
                End Try
            End If
        Catch ex As CommunicationObjectAbortedException
        Catch ex As CommunicationException
            ' Reached for communication failures other than an aborted channel: the empty Catch
            ' just above silently absorbs that derived type and has to stay ahead of this one to
            ' keep doing so.
            Dim messageErreurSoap As String = ex.Message
            ' A 500 ms ping to a public host separates a broken Internet connection from a service
            ' failure; a failed or throwing ping replaces the message with a connection hint.
            Dim ping_test As New Net.NetworkInformation.Ping
            Try
                If ping_test.Send("google.fr", 500).Status <> Net.NetworkInformation.IPStatus.Success Then
                    messageErreurSoap = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch excDNS As Exception
                messageErreurSoap = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try
            logMessageSimpleDALNERIA_INS("VERIFICATION", "Erreur : " & messageErreurSoap)
            ' Here gereErreur runs whether or not directCall wrote the errors file.
            If directCall Then
                Dim encoding As New System.Text.UTF8Encoding(True)
                FileOpen(98, System.Windows.Forms.Application.StartupPath & "\TLSI\INSResponse.xml", OpenMode.Output)
                PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                PrintLine(98, "<errors>")
                PrintLine(98, "     <error>")
                PrintLine(98, "         <code></code>")
                PrintLine(98, "         <message>" & messageErreurSoap & "</message>")
                PrintLine(98, "     </error>")
                PrintLine(98, "</errors>")
                FileClose(98)
            End If
            gereErreur(messageErreurSoap)
        Catch ex As Threading.ThreadAbortException
            ' The runtime raises ThreadAbortException again at the end of this Catch, so nothing
            ' after the Try runs.
            logMessageSimpleDALNERIA_INS("VERIFICATION", "Erreur : Thread Aborted")
            gereErreur()
        Catch ex As TLSi_AssertionLibrary.AssertionException
            logMessageSimpleDALNERIA_INS("VERIFICATION", "Erreur : " & ex.Message)
            ' ToString puts the exception type and stack trace into the displayed text.
            gereErreur(ex.ToString())
        Catch ex As Exception
            logMessageSimpleDALNERIA_INS("VERIFICATION", "Erreur : " & ex.Message)
            gereErreur(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True when injectionINS1 or injectionINS2 under [agrement] in tcecini equals 1; a missing key
    ''' counts as 0. The values 2 to 5 of injectionINS2 that interrogerINS also reacts to do not
    ''' count here.
    ''' </summary>
    Public Function getInjection() As Boolean
        Dim ret As Integer
        Dim ret2 As Integer
        ret = DeclareCS32.GetPrivateProfileInt("agrement", "injectionINS1", 0, tcecini)
        ret2 = DeclareCS32.GetPrivateProfileInt("agrement", "injectionINS2", 0, tcecini)

        getInjection = (ret = 1 Or ret2 = 1)

    End Function

    ''' <summary>
    ''' Inserts hyphens after the fourth and sixth of the first eight characters and drops the rest:
    ''' 12345678000000 becomes 1234-56-78. Input shorter than eight characters throws.
    ''' </summary>
    Private Function convertDate(dateText As String) As String
        Dim ret As String = ""

        For i = 0 To 7
            ret &= dateText(i)
            If i = 3 Or i = 5 Then
                ret &= "-"
            End If
        Next

        Return ret
    End Function

    'interroger l'individu par rapport au service
    Public Sub interrogerINS(Optional ByVal callback_Succes_INS As Structures_publiques_services.BasicCallbackMethode = Nothing, Optional frmSync As System.Windows.Forms.Form = Nothing, Optional callback_valide As Structures_publiques_services.BasicCallbackMethode = Nothing, Optional ByVal bar As System.Windows.Forms.ProgressBar = Nothing)
        ' Searches the identity by card data when useVitale is set, otherwise by the traits in
        ' insBENEC, one request per first name. A same-day cached reply bypasses the service. Each
        ' reply goes to INSResponse.xml and the daily cache, is parsed by handle_INS_response, may
        ' be shown by afficheResultINS and is stored by enregistrerINSApresInterface;
        ' callback_Succes_INS fires only for "00".
        Try
            INSservice.frmSync = frmSync
            Dim withprogress As Boolean = (bar IsNot Nothing)
            Dim path As String = My.Application.Info.DirectoryPath & "\TLSI\Reponses_INS\"
            If Not System.IO.Directory.Exists(path) Then System.IO.Directory.CreateDirectory(path)
            Dim directoryInfo As New System.IO.DirectoryInfo(path)

            ' Same daily cache purge as in verifierINS.
            For Each file As System.IO.FileInfo In directoryInfo.GetFiles()
                If (file.LastWriteTime.CompareTo(DateTime.Today) < 0) Then
                    file.Delete()
                End If
            Next

            Dim dateduJour As Date = System.DateTime.Now
            Dim dateduJourAffichable As String = Format(Year(dateduJour), "0000") & Format(Month(dateduJour), "00") & Format(dateduJour.Day, "00")
            ' A birth date given as dd/MM/yyyy is reordered to year, month, day followed by six
            ' zeros, DD/MM/YYYY becoming YYYYMMDD000000; any other format is kept as is.
            Dim dateNaissance As String = fonctionsCommunes.videsinothing(Date_Naissance) 'format 27/02/2023 format etranger

            If dateNaissance.Contains("/") Then
                dateNaissance = Mid(Date_Naissance, 7, 4) & Mid(Date_Naissance, 4, 2) & Mid(Date_Naissance, 1, 2) & "000000" 'format xml
            End If
            ' Cache key: insured NIR and key, birth date, rank and today's date, so repeating the
            ' same lookup today reuses the stored reply.
            Dim iDChaine As String = NIR_Assure & Cle_NIR_Assure & dateNaissance & rang & dateduJourAffichable

            Dim doc As XmlDocument = New XmlDocument()
            Dim fichRepInsAvecVitale As String = path & iDChaine & ".xml"
            If withprogress Then bar.Value = 40

            If Not forcerAppelDuService Then
                Try
                    If IO.File.Exists(fichRepInsAvecVitale) Then
                        doc.Load(fichRepInsAvecVitale)
                        ' on copie la reponse à l'interrogation pour qu'elle soit utilisee par le programme ensuite
                        doc.Save(String.Concat(System.Windows.Forms.Application.StartupPath, "/TLSI/INSResponse.xml"))
                        If withprogress Then bar.Value = 100
                        ' The cached copy is parsed and persisted; the success callback fires only
                        ' for "00", and no result dialog is shown on this path.
                        handle_INS_response("", fichRepInsAvecVitale)
                        enregistrerINSApresInterface()
                        If ins_assure.code = "00" Then
                            If callback_Succes_INS <> Nothing Then
                                If frmSync Is Nothing Then
                                    callback_Succes_INS()
                                Else
                                    frmSync.Invoke(callback_Succes_INS)
                                End If
                            End If
                        End If
                        Exit Sub
                    End If
                Catch ex As Exception
                    Dim str As String
                    If ex.InnerException Is Nothing Then
                        str = "exception dans appeler INS : " & ex.Message & " " & ex.StackTrace
                    Else
                        str = "exception dans appeler INS : " & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
                    End If
                    OutilsCommunication.Log(str)
                End Try
            End If

            'Envoi de la demande d'identité
            Dim service As ServiceICIR.CIRServiceClient
            service = New ServiceICIR.CIRServiceClient(LiaisonTeleservice(AdresseLPS()), New EndpointAddress(AdresseLPS()))
            ' Unlike verifierINS, the single assertion slot is left Nothing here.
            Dim assertions(0) As ServiceICIR.AssertionType

            ' Leading zeros are stripped and the result left-padded to 12 digits: 0001234 becomes
            ' 000000001234.
            Dim normNumserie As String = numserie.ToString.TrimStart("0").PadLeft(12, "0")
            Dim id_exec As String = identifiant_Type & cle_Identifiant_Type 'pour zones

            If nomApplication <> "IXRANIX" AndAlso moderemplacement = 1 Then
                id_exec = identremplace & cleidentremplace
            End If
            Dim Init As Boolean = common_service_initialization(useVitale, id_exec, Code_specialite, type_Id_National & id_National, normNumserie,
                                                                compteur, G_resCPS, G_resVitale, service.Endpoint, "", "")
            ' A loaded client certificate for mutual TLS is set after initialization and before
            ' any call.
            If certificatMTLS IsNot Nothing Then
                service.ClientCredentials.ClientCertificate.Certificate = certificatMTLS
            End If

            If Not Init Then
                Exit Sub
            Else
                If withprogress Then bar.Value = 50
                Dim lps As ContexteLPS
                lps = createCustomContexteLPS()
                If withprogress Then bar.Value = 60
                Try
                    ' Item2 of the DMP identity status is the document type; it ends up in
                    ' ins_assure.TypeValidation after parsing.
                    typeDocumentIdentite = ""
                    If teleservices_lib_dmp IsNot Nothing Then
                        typeDocumentIdentite = teleservices_lib_dmp.getStatutIdentite(numPatientBase).Item2
                    End If

                    ' customBamINS strips keys and coverage details from the BAM for these
                    ' lookups.
                    Dim bam As ContexteBAM = Create_Bam(type_Id_National & id_National, False)
                    bam = customBamINS(bam)

                    'demande d'identité
                    If useVitale Then
                        ' In card searches typeDocumentIdentite is cleared unless running
                        ' headless.
                        If Not verificationSeulementSansInterface Then typeDocumentIdentite = ""
                        ' Without a birth name, the usual name from the card's first beneficiary
                        ' entry is used.
                        If ServiceCommon.nom_patronymique = "" Then
                            ServiceCommon.nom_patronymique = vitale.benef(1).Fields(VITALE_NOM_USUEL)
                        End If
                        Dim beneficiaire = Create_beneficiaireINS(ServiceCommon.nom_patronymique)

                        ' newContentINS is the serialized card request body, kept only so
                        ' handle_INS_response can log it.
                        Dim rech As rechercherInsAvecCarteVitale = New rechercherInsAvecCarteVitale(assertions, lps, ServiceCommon.CreateMessageID(), bam, beneficiaire)

                        Dim newContentINS As String = ServiceCommon.SerializeContenuToString(rech.RECVITALE, "https://qualiflps.services-ps.ameli.fr/lps")
                        ' Injection mode (injectionINS1 = 1): the request is saved to testINS.xml,
                        ' the live call's reply and errors are discarded, and a popup pauses so a
                        ' reply file can be placed at INSResponse.xml before it is parsed.
                        If DeclareCS32.GetPrivateProfileInt("agrement", "injectionINS1", 0, tcecini) = 1 Then
                            ServiceCommon.SerializeToFile(System.Windows.Forms.Application.StartupPath & "/TLSI/testINS.xml", rech, "https://qualiflps.services-ps.ameli.fr/lps")
                            Try
                                service.rechercherInsAvecCarteVitale(rech)
                            Catch ex As Exception

                            End Try
                            teleservices_librairie.afficherPopUp("Injecter le fichier et appuyer sur ok") 'on arete le processus le temps du test

                        Else
                            ' Normal mode saves the reply to INSResponse.xml, which
                            ' handle_INS_response reads next, and to the daily cache.
                            Dim rep = service.rechercherInsAvecCarteVitale(rech)
                            ServiceCommon.SerializeToFile(System.Windows.Forms.Application.StartupPath & "/TLSI/INSResponse.xml", rep, "https://qualiflps.services-ps.ameli.fr/lps")
                            ServiceCommon.SerializeToFile(fichRepInsAvecVitale, rep, "https://qualiflps.services-ps.ameli.fr/lps")
                        End If
                        handle_INS_response(newContentINS)

                        ' If the birth-name search did not return "00", it is retried with the
                        ' usual name when one exists and differs, using fresh LPS and BAM contexts
                        ' and a new message ID. Under Option Compare Text names that differ only
                        ' in case count as equal, so no retry is made for them.
                        If ins_assure.code <> "00" And ServiceCommon.nom_usuel <> "" And ServiceCommon.nom_usuel <> ServiceCommon.nom_patronymique Then
                            lps = createCustomContexteLPS()
                            bam = Create_Bam(type_Id_National & id_National, False)
                            bam = customBamINS(bam)
                            beneficiaire = Create_beneficiaireINS(ServiceCommon.nom_usuel)

                            rech = New rechercherInsAvecCarteVitale(assertions, lps, ServiceCommon.CreateMessageID(), bam, beneficiaire)
                            newContentINS = ServiceCommon.SerializeContenuToString(rech.RECVITALE, "https://qualiflps.services-ps.ameli.fr/lps")
                            ' The retry obeys injectionINS2 instead, and its parse replaces the
                            ' ins_assure of the first attempt.
                            If DeclareCS32.GetPrivateProfileInt("agrement", "injectionINS2", 0, tcecini) = 1 Then
                                Try
                                    service.rechercherInsAvecCarteVitale(rech)
                                Catch ex As Exception

                                End Try
                                ServiceCommon.SerializeToFile(System.Windows.Forms.Application.StartupPath & "/TLSI/testINS.xml", rech, "https://qualiflps.services-ps.ameli.fr/lps")

                                teleservices_librairie.afficherPopUp("Injecter le fichier et appuyer sur ok") 'on arete le processus le temps du test
                            Else
                                Dim rep = service.rechercherInsAvecCarteVitale(rech)
                                ServiceCommon.SerializeToFile(System.Windows.Forms.Application.StartupPath & "/TLSI/INSResponse.xml", rep, "https://qualiflps.services-ps.ameli.fr/lps")
                                ServiceCommon.SerializeToFile(fichRepInsAvecVitale, rep, "https://qualiflps.services-ps.ameli.fr/lps")
                            End If
                            handle_INS_response(newContentINS)
                        End If
                    Else
                        'reprise des info du telservice B
                        Dim valider As Boolean = True
                        ' fichierDeTest holds a reply file chosen in the form; lieu1 keeps the
                        ' original birthplace so automatic mode can restore it after sending
                        ' without it.
                        Dim fichierDeTest As String = ""
                        Dim lieu1 As String = insBENEC.LieuNaissance
                        Do
                            Dim frm As Form_INS
                            ' Headless runs skip the form, so valider stays True and no test file
                            ' is chosen.
                            If Not verificationSeulementSansInterface Then
                                frm = New Form_INS(insBENEC, "interrogation")
                                frm.ShowDialog()
                                valider = IIf(frm.DialogResult = DialogResult.OK, True, False)
                                fichierDeTest = frm.fichierINS
                            End If
                            ' The first names searched, one request each, are the traits' (as typed in the form).
                            prenoms = insBENEC.Prenom

                            ' The birth date is put into year-month-day form with hyphens through
                            ' getXMLDateFromText and convertDate, overwriting
                            ' insBENEC.DateNaissance.
                            insBENEC.DateNaissance = convertDate(accesAdr.getXMLDateFromText(insBENEC.DateNaissance, True))

                            If valider Then 'gestion de la confirm
                                ' The loop stops early through Exit For inside the inner Do, once
                                ' an identity is found or when there is only one name.
                                For index = 0 To prenoms.Count - 1 ' généraiton d'une phase d'identité par individu dans la table
                                    Dim recreerDemande As Boolean
                                    ' In automatic mode each first name is tried up to twice: the
                                    ' first pass clears a non-empty birthplace and sends without
                                    ' it, the second finds it empty, restores lieu1, stops the
                                    ' repeat and sends with it. With no birthplace to begin with,
                                    ' one request is sent.
                                    If verificationAutomatiqueSansClic Then
                                        recreerDemande = True
                                    Else
                                        recreerDemande = False
                                    End If
                                    Do
                                        If verificationAutomatiqueSansClic Then
                                            If fonctionsCommunes.videsinothing(insBENEC.LieuNaissance).Length > 0 Then
                                                insBENEC.LieuNaissance = Nothing
                                            Else
                                                recreerDemande = False
                                                insBENEC.LieuNaissance = lieu1
                                            End If
                                        End If

                                        'remplissage du message Bam
                                        lps = createCustomContexteLPS()
                                        ' Each request gets new LPS and BAM contexts with an empty
                                        ' coverage, and a new message ID.
                                        bam = Create_Bam(type_Id_National & id_National, False)
                                        bam.COUVERTURE = New Couverture()
                                        insBENEC.Prenom = {""}
                                        ' For names {A, B, C} requests go out with A, then B, then
                                        ' "A B C"; with a single name the only request uses that
                                        ' name.
                                        If index = prenoms.Count - 1 Then
                                            insBENEC.Prenom(0) = Trim(Join(prenoms))
                                        Else
                                            insBENEC.Prenom(0) = prenoms(index)
                                        End If

                                        ' The request is also saved to testINS.xml; newContentINS,
                                        ' the traits body, is used only for logging.
                                        Dim rech As rechercherInsAvecTraitsIdentite = New rechercherInsAvecTraitsIdentite(assertions, lps, ServiceCommon.CreateMessageID(), bam, insBENEC)
                                        ServiceCommon.SerializeToFile(System.Windows.Forms.Application.StartupPath & "/TLSI/testINS.xml", rech, "https://qualiflps.services-ps.ameli.fr/lps")
                                        Dim newContentINS As String = ServiceCommon.SerializeContenuToString(rech.RECSANSVITALE, "https://qualiflps.services-ps.ameli.fr/lps")
                                        ' injectionINS2 = 1 selects injection mode as in the card
                                        ' search; values 2 to 5 select stored reply files below;
                                        ' any other value sends the live request.
                                        Dim ret = DeclareCS32.GetPrivateProfileInt("agrement", "injectionINS2", 0, tcecini)
                                        If ret = 1 Then
                                            Try
                                                service.rechercherInsAvecTraitsIdentite(rech)
                                            Catch ex As Exception

                                            End Try
                                            teleservices_librairie.afficherPopUp("Injecter le fichier et appuyer sur ok") 'on arete le processus le temps du test
                                        Else
                                            Dim path_reponse As String = ""
                                            ' When no reply file was chosen in the form, values 2
                                            ' to 5 pick a stored reply from a fixed folder: 2 only
                                            ' for one particular birth date and birth name, by
                                            ' whether the birthplace is empty or 99999; 3 a
                                            ' no-identity reply; 4 a several-identities reply; 5 a
                                            ' nominal reply, with a specific file for another
                                            ' particular patient.
                                            If ret = 2 And fichierDeTest.Length = 0 Then
                                                If Date_Naissance = "01/11/1985" And insBENEC.NomNaissance = "BRANCHY" Then
                                                    If fonctionsCommunes.videsinothing(insBENEC.LieuNaissance).Length = 0 Or fonctionsCommunes.videsinothing(insBENEC.LieuNaissance) = "99999" Then
                                                        path_reponse = "O:/Segur de la santé DSR/Annexes V2/ins_jeux-d-essais_v20250206/JDD/" & "Rep_CR02_Plusieurs identites trouvees.xml"
                                                    Else
                                                        path_reponse = "O:/Segur de la santé DSR/Annexes V2/ins_jeux-d-essais_v20250206/JDD/" & "Reponse_numcasINSI_01_CasNominal1.xml"
                                                    End If

                                                End If

                                            ElseIf ret = 3 And fichierDeTest.Length = 0 Then
                                                path_reponse = "O:/Segur de la santé DSR/Annexes V2/ins_jeux-d-essais_v20250206/JDD/" & "REP_CR01_Aucune identite trouvee.xml"
                                            ElseIf ret = 4 And fichierDeTest.Length = 0 Then
                                                path_reponse = "O:/Segur de la santé DSR/Annexes V2/ins_jeux-d-essais_v20250206/JDD/" & "Rep_CR02_Plusieurs identites trouvees.xml"
                                            ElseIf ret = 5 And fichierDeTest.Length = 0 Then
                                                If Date_Naissance = "01/01/1976" And insBENEC.NomNaissance = "CLERICO" Then
                                                    path_reponse = "O:\Segur de la santé DSR\Ressources/Reponse_numcasINSI_01_CLERICO_Come.xml"
                                                Else
                                                    path_reponse = "O:/Segur de la santé DSR/Annexes V2/ins_jeux-d-essais_v20250206/JDD/" & "Reponse_numcasINSI_01_CasNominal1.xml"
                                                End If
                                            End If
                                            ' CType throws unless the last endpoint behavior added
                                            ' during initialization is the
                                            ' LordeRia.MessageInspector. Its
                                            ' captured request and SOAP action are needed for the
                                            ' proxy replay below.
                                            Dim inspect = CType(service.Endpoint.EndpointBehaviors(service.Endpoint.EndpointBehaviors.Count - 1), LordeRia.MessageInspector)
                                            Try
                                                If path_reponse.Length > 0 Then
                                                    doc.Load(path_reponse)
                                                    doc.Save(String.Concat(System.Windows.Forms.Application.StartupPath, "/TLSI/INSResponse.xml"))
                                                    doc.Save(fichRepInsAvecVitale)
                                                End If
                                                ' A stored reply is saved over INSResponse.xml and
                                                ' the cache first; the live call still runs when the
                                                ' endpoint's inspector reports proxy-delegated
                                                ' access or when no stored file was picked, and its
                                                ' reply then replaces both files.
                                                If inspect.accesDelegueParProxy Or path_reponse.Length = 0 Then
                                                    Dim rep = service.rechercherInsAvecTraitsIdentite(rech)
                                                    ServiceCommon.SerializeToFile(System.Windows.Forms.Application.StartupPath & "/TLSI/INSResponse.xml", rep, "https://qualiflps.services-ps.ameli.fr/lps")
                                                    ServiceCommon.SerializeToFile(fichRepInsAvecVitale, rep, "https://qualiflps.services-ps.ameli.fr/lps")
                                                End If
                                            Catch exc As ServiceModel.CommunicationObjectAbortedException
                                                ' An aborted channel is replayed through the PSC
                                                ' proxy with the request and SOAP action captured by
                                                ' the inspector when access is delegated; otherwise
                                                ' it is rethrown to the outer empty Catch, which
                                                ' ends the method with no message. A cancelled
                                                ' operation is always replayed the same way, and no
                                                ' reply is serialized in either replay branch.
                                                If inspect.accesDelegueParProxy Then
                                                    'relance via le proxy
                                                    LordeRia.accesPSC.AppelServiceAPIPSC(inspect.RequestMessage, inspect.soapAction, "")
                                                Else
                                                    Throw exc

                                                End If
                                            Catch excTask As OperationCanceledException
                                                'relance via le proxy
                                                LordeRia.accesPSC.AppelServiceAPIPSC(inspect.RequestMessage, inspect.soapAction, "")
                                            End Try
                                        End If
                                        ' The parse reads INSResponse.xml as it stands after the
                                        ' branch above and may throw RetourINSException.
                                        handle_INS_response(newContentINS)
                                        ' Exit For also leaves the inner Do, so in automatic mode
                                        ' a first pass sent without birthplace can end the search
                                        ' and leave insBENEC.LieuNaissance as Nothing.
                                        If ins_assure.code = "00" Or prenoms.Count = 1 Then
                                            Exit For
                                        End If

                                    Loop While recreerDemande
                                Next
                            Else
                                Exit Sub
                            End If

                            ' A several-identities reply ("02") in interactive mode shows the
                            ' result, then loops back to the form so the traits can be changed and
                            ' searched again.
                            If ins_assure.code = "02" And Not verificationSeulementSansInterface Then
                                afficheResultINS()
                            End If
                        Loop While (ins_assure.code = "02" And Not verificationSeulementSansInterface)

                    End If

                    If withprogress Then bar.Value = 100
                    'gestion des reponses
                    Dim valid = True
                    ' The result is shown when dialogs are allowed, and also in headless automatic
                    ' mode when the code is not "00", so the error reaches
                    ' callback_Erreur_INS_automatique.
                    If (Not verificationSeulementSansInterface Or (verificationAutomatiqueSansClic And ins_assure.code <> "00")) Then
                        valid = afficheResultINS()
                    End If

                    ' afficheResultINS returns True only for "00" confirmed in ResultINS; when it
                    ' is not called, valid stays True, so a headless non-automatic failure still
                    ' reaches enregistrerINSApresInterface and marks the patient
                    ' FICTIVE_A_CONFIRMER.
                    If valid Then
                        enregistrerINSApresInterface()
                        If ins_assure.code = "00" Then
                            If callback_Succes_INS <> Nothing Then
                                If frmSync Is Nothing Then
                                    callback_Succes_INS()
                                Else
                                    frmSync.Invoke(callback_Succes_INS)
                                End If
                            End If
                        End If
                    End If
                Catch faultException As System.ServiceModel.FaultException
                    ' Unlike in verifierINS, gereErreur runs here whatever directCall is and
                    ' before the errors file is written, and it gets no code, so it shows "99".
                    Dim code = ""
                    Dim messageErreurSoap = ServiceCommon.GetMessageFault(faultException, code)
                    logMessageSimpleDALNERIA_INS("INTERROGATION", "erreur = " & messageErreurSoap & vbNewLine & faultException.StackTrace)
                    gereErreur(messageErreurSoap)
                    If directCall Then
                        Dim encoding As New System.Text.UTF8Encoding(True)
                        FileOpen(98, System.Windows.Forms.Application.StartupPath & "\TLSI\INSResponse.xml", OpenMode.Output)
                        PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                        PrintLine(98, "<errors>")
                        PrintLine(98, "     <error>")
                        PrintLine(98, "         <code>" & System.Security.SecurityElement.Escape(code) & "</code>")
                        PrintLine(98, "         <message>" & System.Security.SecurityElement.Escape(messageErreurSoap) & "</message>")
                        PrintLine(98, "     </error>")
                        PrintLine(98, "</errors>")
                        FileClose(98)
                    End If
                    Exit Sub
                End Try
            End If
        Catch ex As CommunicationObjectAbortedException
        Catch ex As CommunicationException
            Dim messageErreurSoap As String = ex.Message
            Dim ping_test As New Net.NetworkInformation.Ping
            Try
                If ping_test.Send("google.fr", 500).Status <> Net.NetworkInformation.IPStatus.Success Then
                    messageErreurSoap = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch excDNS As Exception
                messageErreurSoap = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try
            logMessageSimpleDALNERIA_INS("INTERROGATION", "erreur = " & messageErreurSoap & vbNewLine & ex.StackTrace)
            If directCall Then
                Dim encoding As New System.Text.UTF8Encoding(True)
                FileOpen(98, System.Windows.Forms.Application.StartupPath & "\TLSI\INSResponse.xml", OpenMode.Output)
                PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                PrintLine(98, "<errors>")
                PrintLine(98, "     <error>")
                PrintLine(98, "         <code></code>")
                PrintLine(98, "         <message>" & messageErreurSoap & "</message>")
                PrintLine(98, "     </error>")
                PrintLine(98, "</errors>")
                FileClose(98)
            End If
            gereErreur(messageErreurSoap)
        Catch ex As Threading.ThreadAbortException
            logMessageSimpleDALNERIA_INS("INTERROGATION", "erreur = Thread Aborted")
            gereErreur()
        Catch ex As TLSi_AssertionLibrary.AssertionException
            logMessageSimpleDALNERIA_INS("INTERROGATION", "erreur = " & ex.Message & vbNewLine & ex.StackTrace)
            gereErreur(ex.ToString())
        Catch ex As RetourINSException
            ' RetourINSException comes from handle_INS_response when a "00" reply has an
            ' unreadable birth date or missing traits; its text is in erreur, not Message.
            logMessageSimpleDALNERIA_INS("INTERROGATION", "code: 00 Message: " & ex.erreur & vbNewLine & ex.StackTrace)
            gereErreur(ex.erreur)
        Catch ex As Exception
            logMessageSimpleDALNERIA_INS("INTERROGATION", "erreur = " & ex.Message & vbNewLine & ex.StackTrace)
            gereErreur(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the outcome held in ins_assure and returns True only when a "00" result is confirmed
    ''' in the ResultINS dialog; every failure path returns False.
    ''' </summary>
    Private Function afficheResultINS(Optional ByVal bar As System.Windows.Forms.ProgressBar = Nothing) As Boolean

        If ins_assure.code = "00" Then
            ' For "00" the stored DMP individual is shown against the reply, with its birth date
            ' and first name taken from insBENEC.
            Dim new_statut = teleservices_lib_dmp.getIndividusINS(teleservices_librairie.getIdentifiantPatientCourant())
            new_statut.DateNaissance = insBENEC.DateNaissance
            new_statut.prenom = insBENEC.Prenom(0)
            Dim frm As New ResultINS(ins_assure, new_statut)
            frm.ShowDialog()
            If bar IsNot Nothing Then bar.Value = 0
            If (frm.DialogResult = DialogResult.OK) Then
                afficheResultINS = True
            Else
                afficheResultINS = False
            End If
        ElseIf ins_assure.code = "98" Then
            ' "98" is reported as a missing CPS card.
            teleservices_librairie.afficherPopUp("CPS Absente veuillez la réintroduire (code: " & ins_assure.code & ")")
            afficheResultINS = False
        Else
            ' Two "99" labels are rewritten into user guidance; String.Contains is ordinal and
            ' case-sensitive, unaffected by Option Compare Text.
            If ins_assure.libelle.Contains("Le service est temporairement inaccessible") And ins_assure.code = "99" Then
                ins_assure.libelle = "Le patient n'a pas été retrouvé" & vbNewLine & vbNewLine & "Vérifier que vous avez bien rentré les informations du patient" & vbNewLine & "En particulier : Vérifiez que vous avez le bon Nom de Naissance et la bonne Date de Naissance" & vbNewLine & vbNewLine & "Il se peut aussi que le service soit indisponible"
            End If
            If ins_assure.libelle.Contains("Index: 0, Size: 0") And ins_assure.code = "99" Then
                ins_assure.libelle = "Plusieurs Patients trouvés avec ces Informations" & vbNewLine & "Si vous n'avez pas rentré le lieu de naissance vous devez le remplir pour valider l'ins" & vbNewLine & "Vous pouvez aussi rajouter les prénoms de naissance"
            End If
            ' In automatic mode with a callback the error goes to the callback, otherwise to a
            ' popup; either way the text ends with the code in parentheses.
            If verificationAutomatiqueSansClic And callback_Erreur_INS_automatique IsNot Nothing Then
                If ins_assure.code = "01" Then
                    callback_Erreur_INS_automatique("Aucune identité n’a été trouvée par le téléservice INSi (code: " & ins_assure.code & ")")
                ElseIf ins_assure.code = "02" Then
                    callback_Erreur_INS_automatique(" Plusieurs identités approchantes ont été trouvées par le téléservice INSi. (code: " & ins_assure.code & ")")
                Else
                    callback_Erreur_INS_automatique(ins_assure.libelle & " (code: " & ins_assure.code & ")")
                End If

            Else
                teleservices_librairie.afficherPopUp(ins_assure.libelle & " (code: " & ins_assure.code & ")")
            End If
            ' After a failure, a Fictive status is reset to the previous history
            ' entry's status, or to -1 when there is none.
            Dim old_statut = teleservices_lib_dmp.getStatutIdentite(numPatientBase)
            If old_statut.Item1 = statutIdentite.Fictive Then
                Dim new_statut = teleservices_lib_dmp.rafraichirIndividusINS(numPatientBase)
                If new_statut.ins_histo.Count > 1 Then
                    teleservices_lib_dmp.setStatutIdentite(new_statut.ins_histo(1).statut, numPatientBase, insBENEC.NomNaissance)
                Else
                    teleservices_lib_dmp.setStatutIdentite(-1, numPatientBase, insBENEC.NomNaissance)
                End If

            End If
            afficheResultINS = False
        End If
    End Function

    ''' <summary>
    ''' Shows the reply label only with a test card, and runs methode, on frmSync's thread when set,
    ''' only when the code is not "00".
    ''' </summary>
    Private Sub afficheResultINS_verif(Optional ByVal methode As Structures_publiques_services.BasicCallbackMethode = Nothing, Optional ByVal bar As System.Windows.Forms.ProgressBar = Nothing)
        If carte_de_test Then teleservices_librairie.afficherPopUp(ins_assure.libelle + " (code: " & ins_assure.code & ")")
        If methode <> Nothing AndAlso ins_assure.code <> "00" Then
            If frmSync Is Nothing Then
                methode()
            Else
                frmSync.Invoke(methode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Persists a lookup result: "00" saves the patient INS; any other code sets
    ''' FICTIVE_A_CONFIRMER and records a verification error. The error flag passed here is False,
    ''' whereas handle_INS_response_verif passes True.
    ''' </summary>
    Private Sub enregistrerINSApresInterface()
        If ins_assure.code = "00" Then
            Teleservices_lib_dmp.enregistrePatientINS(numPatientBase, True)
        Else
            teleservices_lib_dmp.setStatutIdentite(statutIdentite.FICTIVE_A_CONFIRMER, numPatientBase, ins_assure.prenom)
            teleservices_lib_dmp.setErreurIdentitePatient(numPatientBase, "Verification Invalide, Verifier documents d'identité", False)
        End If
    End Sub

    'Gere la reponse d'identité lors d'une interrogation INS
    Public Sub handle_INS_response(requete As String, Optional path_reponse As String = Nothing)
        ' Parses the lookup reply, from path_reponse or else TLSI/INSResponse.xml, into a new
        ' ins_assure: the active identifier into ins_histo(0), each historical one after it, the
        ' traits (TIQ) and the reply code and label (CR). It logs every reply through logResult,
        ' then, for "00" only, raises RetourINSException when the birth date does not parse or a
        ' required trait is empty.
        Dim xmldoc As XmlDocument = New XmlDocument()
        If path_reponse <> Nothing Then
            xmldoc.Load(path_reponse)
        Else
            xmldoc.Load(System.Windows.Forms.Application.StartupPath & "/TLSI/INSResponse.xml")
        End If

        ' RESULTAT is first looked up by qualified name, which misses a prefixed element; an empty
        ' XmlNodeList returns Nothing for index 0, which triggers the namespace-based lookup. If
        ' neither finds it, nodeDocument is Nothing and the loop below throws.
        Dim nodesDis As XmlNodeList = xmldoc.DocumentElement.GetElementsByTagName("RESULTAT")
        If nodesDis(0) Is Nothing Then
            nodesDis = xmldoc.DocumentElement.GetElementsByTagName("RESULTAT", "http://www.cnamts.fr/INSiResultat")
        End If
        Dim nodeDocument As XmlNode = nodesDis(0)
        ins_assure = New INDIVIDU_INS
        ins_assure.ins_histo = New List(Of INS)
        ins_assure.ins_histo.Add(New INS)
        ' The default NirIndividu is the beneficiary's NIR and key when known, else the insured
        ' person's; an IDINDIVIDU under INSACTIF replaces it.
        If NIR_Beneficiaire.Length > 0 Then
            ins_assure.NirIndividu = NIR_Beneficiaire & Cle_NIR_Beneficiaire
        Else
            ins_assure.NirIndividu = NIR_Assure & Cle_NIR_Assure
        End If

        For Each nodeFirstReponse As XmlNode In nodeDocument.ChildNodes
            Dim nodeReponse As XmlNode
            ' LocalName is compared with "INDIVIDU" and "CR" case-insensitively under Option
            ' Compare Text, like the upper-cased Select Case names inside.
            If (nodeFirstReponse.LocalName = "INDIVIDU") Then
                For Each nodeEntreOR As XmlNode In nodeFirstReponse.ChildNodes
                    Select Case nodeEntreOR.LocalName.ToUpper()
                        Case "INSACTIF"
                            For Each nodeReponse In nodeEntreOR.ChildNodes
                                Select Case nodeReponse.LocalName.ToUpper()
                                    Case "IDINDIVIDU"
                                        For Each nodeEntreIdent As XmlNode In nodeReponse.ChildNodes
                                            Select Case nodeEntreIdent.LocalName.ToUpper()
                                                Case "NUMIDENTIFIANT"
                                                    ins_assure.ins_histo(0).num_identifiant = nodeEntreIdent.InnerText
                                                Case "CLE"
                                                    ins_assure.ins_histo(0).cle = nodeEntreIdent.InnerText

                                            End Select
                                            ' Recomputed after each child, so once both
                                            ' NUMIDENTIFIANT and CLE are read it holds identifier
                                            ' followed by key.
                                            ins_assure.NirIndividu = ins_assure.ins_histo(0).num_identifiant & ins_assure.ins_histo(0).cle

                                        Next
                                    Case "OID"
                                        ins_assure.ins_histo(0).OID = nodeReponse.InnerText
                                End Select
                            Next
                        ' Each INSHISTO element becomes one more INS entry in document order, so
                        ' ins_histo(1) is the first historical identifier.
                        Case "INSHISTO"
                            Dim insH As INS = New INS
                            For Each nodeReponse In nodeEntreOR.ChildNodes
                                Select Case nodeReponse.LocalName.ToUpper()
                                    Case "IDINDIVIDU"
                                        For Each nodeEntreIdent As XmlNode In nodeReponse.ChildNodes
                                            Select Case nodeEntreIdent.LocalName.ToUpper()
                                                Case "NUMIDENTIFIANT"
                                                    insH.num_identifiant = nodeEntreIdent.InnerText
                                                Case "CLE"
                                                    insH.cle = nodeEntreIdent.InnerText
                                            End Select
                                        Next
                                    Case "OID"
                                        insH.OID = nodeReponse.InnerText
                                End Select
                            Next
                            ins_assure.ins_histo.Add(insH)
                        Case "TIQ"
                            For Each nodeEntreTiq As XmlNode In nodeEntreOR.ChildNodes
                                Select Case nodeEntreTiq.LocalName.ToUpper()
                                    Case "NOMNAISSANCE"
                                        ins_assure.nom_naissance = nodeEntreTiq.InnerText
                                    Case "PRENOM"
                                        ins_assure.prenom = nodeEntreTiq.InnerText
                                    Case "LISTEPRENOM"
                                        ins_assure.prenoms = nodeEntreTiq.InnerText
                                    Case "SEXE"
                                        ins_assure.sexe = nodeEntreTiq.InnerText
                                    Case "DATENAISSANCE"
                                        ins_assure.DateNaissance = nodeEntreTiq.InnerText
                                    Case "LIEUNAISSANCE"
                                        ins_assure.LieuNaissance = nodeEntreTiq.InnerText
                                End Select
                            Next
                    End Select
                Next
            ElseIf nodeFirstReponse.LocalName = "CR" Then
                ' The reply code goes to ins_assure.code and its label to libelle.
                For Each nodeEntreCR As XmlNode In nodeFirstReponse.ChildNodes
                    Select Case nodeEntreCR.LocalName.ToUpper()
                        Case "CODECR"
                            ins_assure.code = nodeEntreCR.InnerText
                        Case "LIBELLECR"
                            ins_assure.libelle = nodeEntreCR.InnerText
                    End Select
                Next

            End If
        Next
        ' If only the list of first names came back, the first name is its first space-separated
        ' word: "MARIE ANNE" gives "MARIE". Because of this, the missing first-name message below
        ' appears only when both are empty.
        If String.IsNullOrEmpty(ins_assure.prenom) And Not String.IsNullOrEmpty(ins_assure.prenoms) Then
            ins_assure.prenom = ins_assure.prenoms.Split(New Char() {" "c})(0)
        End If
        ' Logged before validation, so rejected "00" replies still appear in the log.
        logResult(requete, ins_assure, numPatientBase)
        ins_assure.TypeValidation = typeDocumentIdentite

        If ins_assure.code = "00" Then
            Dim date_verif As Date
            ' Date.TryParse uses the current culture, so the DATENAISSANCE text must be readable
            ' in it.
            If Not Date.TryParse(ins_assure.DateNaissance, date_verif) Then
                Throw New RetourINSException("Identité trouvée mais date de naissance invalide")
            End If

            ' Example: a "00" reply without SEXE and LISTEPRENOM raises "Identité trouvée mais
            ' incomplète (Sexe Vide) (Prénoms de Naissance Vides)".
            If String.IsNullOrEmpty(ins_assure.nom_naissance) Or
                String.IsNullOrEmpty(ins_assure.prenom) Or
                String.IsNullOrEmpty(ins_assure.sexe) Or
                String.IsNullOrEmpty(ins_assure.prenoms) Then
                Dim msg As String = "Identité trouvée mais incomplète"
                If String.IsNullOrEmpty(ins_assure.nom_naissance) Then msg &= " (Nom de Naissance Vide)"
                If String.IsNullOrEmpty(ins_assure.prenom) Then msg &= " (1er Prénom de Naissance Vide)"
                If String.IsNullOrEmpty(ins_assure.sexe) Then msg &= " (Sexe Vide)"
                If String.IsNullOrEmpty(ins_assure.prenoms) Then msg &= " (Prénoms de Naissance Vides)"
                Throw New RetourINSException(msg)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Completes a partial date given as year-month-day with hyphens, zeros marking unknown parts.
    ''' An unknown year (0000) is asked for in an InputBox until a numeric value is entered; unknown
    ''' month and day give 12-31, an unknown month alone gives 01 with the given day, an unknown day
    ''' alone gives the given month and 01. Example: YYYY-00-00 becomes YYYY-12-31. Input with fewer
    ''' than three parts throws.
    ''' </summary>
    Public Function checkDate(dateNaiss As String) As String
        Dim tabDate As String() = dateNaiss.Split("-")
        Dim annee As String = ""
        Dim mois As String = ""
        Dim jour As String = ""
        If tabDate(0) = "0000" Then

            Do While (annee = "")
                annee = InputBox("Année de naissance du patient estimée", "Année non rensignée")

                If annee = "" Or Not IsNumeric(annee) Then
                    teleservices_librairie.afficherPopUp("Annee de naissance obligatoire ou incorrect ")
                    annee = ""
                End If

            Loop
        Else
            annee = tabDate(0)
        End If

        If tabDate(1) = "00" And tabDate(2) = "00" Then ' mois inconnu, jour 31 mois encours
            mois = "12"
            jour = "31"
        ElseIf tabDate(1) = "00" Then 'mois inconnu
            mois = "01"
            jour = tabDate(2)
        ElseIf tabDate(2) = "00" Then 'jour inconnu
            mois = tabDate(1)
            jour = "01"
        Else
            mois = tabDate(1)
            jour = tabDate(2)
        End If
        Return annee & "-" & mois & "-" & jour

    End Function

    'gere laverification de l'individu
    Public Sub handle_INS_response_verif(Optional path_reponse As String = Nothing)
        ' Parses a verification reply from path_reponse or TLSI/INSResponse.xml. A reply without
        ' CrUnitaire is handled as a lookup reply by handle_INS_response and persisted, leaving
        ' retourOK untouched; otherwise the code and label decide retourOK or the DMP update.
        Dim xmldoc As XmlDocument = New XmlDocument()
        If path_reponse <> Nothing Then
            xmldoc.Load(path_reponse)
        Else
            xmldoc.Load(System.Windows.Forms.Application.StartupPath & "/TLSI/INSResponse.xml")
        End If

        Dim nodesDis As XmlNodeList = xmldoc.DocumentElement.GetElementsByTagName("CrUnitaire")
        If nodesDis.Count = 0 Then
            handle_INS_response("", path_reponse)
            enregistrerINSApresInterface()
            Exit Sub

        End If
        Dim nodeDocument As XmlNode = nodesDis(0)
        ins_assure = New INDIVIDU_INS
        ins_assure.ins_histo = New List(Of INS)
        ins_assure.ins_histo.Add(New INS)
        ' Only the first child of the first CrUnitaire is read; its CODE and LIBELLE children give
        ' the result.
        Dim nodeFirstReponse As XmlNode = nodeDocument.ChildNodes(0)
        Dim nodeReponse As XmlNode
        For Each nodeReponse In nodeFirstReponse.ChildNodes
            Select Case nodeReponse.LocalName.ToUpper()
                Case "CODE"
                    ins_assure.code = nodeReponse.InnerText
                Case "LIBELLE"
                    ins_assure.libelle = nodeReponse.InnerText
            End Select
        Next
        If ins_assure.code = "00" Then
            logMessageSimpleDALNERIA_INS("VERIFICATION", "Code: 00  Message: OK")
        Else
            logMessageSimpleDALNERIA_INS("VERIFICATION", "Erreur Code: " & ins_assure.code & " ," & ins_assure.libelle)
        End If
        ' With verificationSansMajINS only retourOK and, on failure, the patient's error flag
        ' change; otherwise "00" saves the patient INS and any other code marks the identity
        ' FICTIVE_A_CONFIRMER with the error flag set.
        If verificationSansMajINS Then
            If ins_assure.code = "00" Then
                retourOK = True
            Else
                retourOK = False
                teleservices_lib_dmp.setErreurIdentitePatient(numPatientBase, "Verification Invalide, Verifier documents d'identité", True)
            End If
        Else
            If ins_assure.code = "00" Then
                Teleservices_lib_dmp.enregistrePatientINS(numPatientBase, True)
            Else
                teleservices_lib_dmp.setStatutIdentite(statutIdentite.FICTIVE_A_CONFIRMER, numPatientBase, ins_assure.prenom)
                teleservices_lib_dmp.setErreurIdentitePatient(numPatientBase, "Verification Invalide, Verifier documents d'identité", True)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Appends a multi-line block to the INS log: the getLog line for the request, then the active
    ''' identifier and OID, all identifiers with their keys concatenated, and the traits.
    ''' </summary>
    Private Sub logResult(requete As String, assure_ins As INDIVIDU_INS, idPatient As String)
        Dim insHisto As String = ""

        ' ins_histo(0) is included, so the INS_HISTO value begins with the active identifier and
        ' key.
        For Each unInsH In assure_ins.ins_histo
            insHisto &= unInsH.num_identifiant & unInsH.cle
        Next
        Dim msg As String = assure_ins.libelle
        ' Under Option Compare Text a label of "ok" or "Ok" is replaced too.
        If msg = "OK" Then msg = "une identité unique a été trouvée"
        Dim messlog As String = getLog("INTERROGATION", "-->Code: " & assure_ins.code & "  Message: " & msg, requete)
        messlog &= "    INS_ACTIF: " & assure_ins.ins_histo(0).num_identifiant & vbNewLine & "    O.I.D ACTIF: " & assure_ins.ins_histo(0).OID & vbNewLine & "    INS_HISTO: " & insHisto & vbNewLine
        messlog &= "    NOM    : " & assure_ins.nom_naissance & vbNewLine & "    PRENOMS: " & assure_ins.prenoms & vbNewLine & "    SEXE   : " & assure_ins.sexe & vbNewLine & "    LIEU NAISSANCE: " + assure_ins.LieuNaissance & ";" & vbNewLine

        My.Computer.FileSystem.WriteAllText(teleservices_dossier_patient.getBasePatientSoftwareDirectory() & "/TLSI/DalneriaINS.log", messlog, True)
    End Sub

    ''' <summary>
    ''' Reports an error by replacing ins_assure with the given code (or "99") and message (or a
    ''' generic text) and calling afficheResultINS. For any code other than "00" or "98" that also
    ''' applies the Fictive status reset and, in automatic mode, sends the text to the error
    ''' callback instead of a popup.
    ''' </summary>
    Private Sub gereErreur(Optional ByVal erreur As String = Nothing, Optional ByVal code As String = Nothing, Optional ByVal bar As System.Windows.Forms.ProgressBar = Nothing)
        ' In headless mode nothing happens: ins_assure is not replaced and no callback fires.
        If Not verificationSeulementSansInterface Then
            ins_assure = New INDIVIDU_INS
            If code Is Nothing Then
                ins_assure.code = "99"
            Else
                ins_assure.code = code
            End If
            If erreur Is Nothing Then
                erreur = "Une erreur est survenue lors de l'appel du service"
            End If
            ins_assure.libelle = erreur
            afficheResultINS()
        End If
    End Sub

    ''' <summary>
    ''' Strips the keys from the insured id and the beneficiary NIR and clears GrandRegime,
    ''' Organisme and CodeCentre for the lookup requests. Any exception, such as a missing
    ''' COUVERTURE, is ignored, so the BAM comes back with only the clears done before it.
    ''' </summary>
    Private Function customBamINS(bam As ContexteBAM) As ContexteBAM
        Try
            If bam.COUVERTURE.ASSURE IsNot Nothing Then
                bam.COUVERTURE.ASSURE.Id.Cle = Nothing
            End If
            If bam.COUVERTURE.BENEFICIAIRE IsNot Nothing AndAlso bam.COUVERTURE.BENEFICIAIRE.Nir IsNot Nothing Then
                bam.COUVERTURE.BENEFICIAIRE.Nir.Cle = Nothing
            End If

            bam.COUVERTURE.GrandRegime = Nothing
            bam.COUVERTURE.Organisme = Nothing
            bam.COUVERTURE.CodeCentre = Nothing
        Catch ex As Exception

        End Try
        Return bam

    End Function

    ''' <summary>
    ''' The test authorisation applies when encoursagrement = 1 or with a test card. TALMERA is sent
    ''' as "TELTAREX". Any other application gets Nothing.
    ''' </summary>
    Private Function createCustomContexteLPS() As ContexteLPS
        If nomApplication = "IXRANIX" Then
            ' Minor is padded to two digits: version 3.5.7 gives "3.05.7". The TELTAREX branch drops
            ' Build and gives "3.05".
            Dim versionApp As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00") & "." & My.Application.Info.Version.Build

            If encoursagrement = 1 Or carte_de_test Then
                createCustomContexteLPS = ServiceCommon.CreateContexteLPS(type_Id_National & id_National, "IXRANIX", "<NUM_AUTORISATION_TEST_1>", "9.04", versionApp)

            Else
                createCustomContexteLPS = ServiceCommon.CreateContexteLPS(type_Id_National & id_National, "IXRANIX", "<NUM_AUTORISATION_PROD_1>", "9.04", versionApp)
            End If
        ElseIf nomApplication = "TELTAREX" Or nomApplication = "TALMERA" Then
            Dim versionApp As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")
            If encoursagrement = 1 Or carte_de_test Then
                createCustomContexteLPS = ServiceCommon.CreateContexteLPS(type_Id_National & id_National, "TELTAREX", "<NUM_AUTORISATION_TEST_2>", "9.02", versionApp)
            Else
                createCustomContexteLPS = ServiceCommon.CreateContexteLPS(type_Id_National & id_National, "TELTAREX", "<NUM_AUTORISATION_PROD_2>", "9.02", versionApp)
            End If
        Else
            ' Any other application name yields Nothing, which the callers pass unchanged into
            ' their requests.
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds a text payload: two-character header, two-character version and 22 zeros for the
    ''' device serial, then tagged fields S1 to S7, each value C40-encoded by accesINS.encodeC40:
    ''' identifier plus key, OID, first names, birth name, sex, birth date as dd-MM-yyyy and
    ''' birthplace. A group separator, Chr(29), follows S2, S3 and S4 only. An empty history yields
    ''' "".
    ''' </summary>
    Public Function creerQrCodeINS(ByRef infIns As INDIVIDU_INS) As String

        Dim ret As String
        If infIns.ins_histo.Count = 0 Then Return ""
        ret = "IS" 'cle du logiciel
        ret &= "01" 'Version
        ret &= "0000000000000000000000" 'Serial Number de l'appareil    fixe
        ret &= "S1" & accesINS.encodeC40(infIns.ins_histo(0).num_identifiant & infIns.ins_histo(0).cle)
        ret &= "S2" & accesINS.encodeC40(infIns.ins_histo(0).OID) & Chr(29)
        ret &= "S3" & accesINS.encodeC40(infIns.prenoms) & Chr(29)
        ret &= "S4" & accesINS.encodeC40(infIns.nom_naissance) & Chr(29)
        ret &= "S5" & accesINS.encodeC40(infIns.sexe)
        Dim datenaiss As Date
        ' The implicit String-to-Date conversion uses the current culture and throws
        ' InvalidCastException on text it cannot read.
        datenaiss = infIns.DateNaissance
        ret &= "S6" & accesINS.encodeC40(datenaiss.ToString("dd-MM-yyyy"))
        ret &= "S7" & accesINS.encodeC40(infIns.LieuNaissance)

        Return ret
    End Function

    ''' <summary>
    ''' Imports the first patient found in a pipe-delimited HL7-style message: reads identity fields
    ''' from the PID segment, finds or creates the local patient, stores the birthplace-based INS
    ''' individual, then records the received identifier through verifierNirINSRecu.
    ''' </summary>
    Public Sub integrerFluxIdentiteDeString(ByRef strFile As String, emetteur As String)
        Dim patient As CDAReader.clUnePersonne = Nothing
        ' Any line feed left in a segment name by this split is removed before the name is
        ' compared.
        Dim arrayLines() As String = strFile.Split(vbCrLf)
        For i As Integer = 0 To arrayLines.Length - 1
            If arrayLines(i).Trim.Length = 0 Then Continue For

            Dim arrayColonnes() As String = arrayLines(i).Split("|")
            Dim nomSegment = arrayColonnes(0).Replace(vbLf, "")
            ' The PID is expected two lines after MSH. If that line is not a PID with at least 12
            ' fields, i is advanced by 4, so with the loop's own step the next line examined is
            ' five after MSH. Only the first MSH followed by a usable PID is imported; Exit For
            ' ends the scan.
            If nomSegment = "MSH" AndAlso i + 2 < arrayLines.Length Then
                Dim nomchampLigneSuivante() As String = arrayLines(i + 2).Split("|")
                Dim nomSegmentLigneSuivante As String = nomchampLigneSuivante(0).Replace(vbLf, "")
                If nomSegmentLigneSuivante = "PID" AndAlso nomchampLigneSuivante.Length > 11 Then
                    patient = New CDAReader.clUnePersonne
                    Dim arrayColonnesPID() As String = nomchampLigneSuivante
                    ' Field indexes equal the PID field numbers because index 0 is the segment
                    ' name: PID-3 gives the id (component 1) and the organisation (component 4),
                    ' PID-5 the names, PID-7 the birth date, PID-8 the sex and PID-11 the
                    ' birthplace code.
                    Dim tabUniqueId() As String = arrayColonnesPID(3).Split("^"c)
                    patient.id = tabUniqueId(0)
                    patient.idOrganisation = If(tabUniqueId.Length > 3, tabUniqueId(3), "")
                    ' Fields(5) : bloc nom prenom
                    Dim tabNames() As String = arrayColonnesPID(5).Split("~"c)
                    ' Each repetition of PID-5 is classed by its seventh component: L gives birth
                    ' name and first name, D the used names; repetitions with fewer than seven
                    ' components are skipped.
                    For index = 0 To tabNames.Length - 1
                        Dim tabNomPrenoms() As String = tabNames(index).Split("^"c)
                        If tabNomPrenoms.Length <= 6 Then Continue For
                        Select Case tabNomPrenoms(6)
                            Case "L"
                                patient.nom = tabNomPrenoms(0)
                                patient.prenom = tabNomPrenoms(1)
                                patient.prenoms = tabNomPrenoms(1)
                            Case "D"
                                patient.nomUtilise = tabNomPrenoms(0)
                                patient.prenomUtilise = tabNomPrenoms(1)
                            Case "S"
                                ' utiliser pour le TDP
                        End Select
                    Next
                    ' ParseExact needs exactly eight digits in yyyyMMdd order; a value with a time
                    ' part throws.
                    patient.dateNaissanceStr = DateTime.ParseExact(arrayColonnesPID(7), "yyyyMMdd", Nothing).ToString("dd/MM/yyyy")
                    patient.sexe = arrayColonnesPID(8)
                    ' The birthplace code is the fifth component of PID-11; with fewer components
                    ' adresseNaissance stays Nothing and the ?. accesses below yield Nothing.
                    Dim tabLieuNaissance() As String = arrayColonnesPID(11).Split("^"c)
                    If tabLieuNaissance.Length >= 5 Then
                        patient.adresseNaissance = New CDAReader.adresseStruct()
                        patient.adresseNaissance.lieuInsee = tabLieuNaissance(4)
                    End If

                    ' An existing patient is looked up by birth name, used name, first name and
                    ' birth date; a negative result creates one carrying the PID-3 id.
                    Dim numpatienttraitement As Integer = teleservices_dossier_patient.getNumPatient(patient.nom, patient.nomUtilise, patient.prenom, patient.dateNaissanceStr, "")
                    If numpatienttraitement < 0 Then ' le patient n'existe pas dans le SI, on le cree
                        numpatienttraitement = teleservices_dossier_patient.CreerPatient(patient.nom, patient.prenom, CDate(patient.dateNaissanceStr), "", 0, Now, Now, patient.id)
                    End If
                    ' The INS individual, and outside TELTAREX the code_INSEE field, are set only
                    ' when a birthplace code was received.
                    If videsinothing(patient.adresseNaissance?.lieuInsee).Length > 0 Then
                        Dim statutIdentite = New INDIVIDU_INS()
                        statutIdentite.sexe = patient.sexe
                        statutIdentite.prenoms = patient.prenoms
                        statutIdentite.LieuNaissance = videsinothing(patient.adresseNaissance?.lieuInsee)
                        statutIdentite.NirIndividu = ""
                        statutIdentite.nom_naissance = patient.nom
                        teleservices_lib_dmp.setIndividuINS(numpatienttraitement, statutIdentite)
                        If nomApplication <> "TELTAREX" Then
                            Dim recpat As DAO.Recordset = teleservices_dossier_patient.getRecordsetPatient(numpatienttraitement)
                            If recpat IsNot Nothing Then
                                If Not recpat.EOF Then
                                    recpat.Edit()
                                    recpat.Fields("code_INSEE").Value = videsinothing(patient.adresseNaissance?.lieuInsee)
                                    recpat.Update()
                                End If

                            End If
                        End If

                    End If
                    ' Records the received identifier in StatutINS for the found or created
                    ' patient.
                    verifierNirINSRecu(numpatienttraitement, patient, emetteur, True)
                    Exit For

                Else
                    i += 4
                    Continue For
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Lets the user pick an identity message file and imports it under a fixed sender identifier.
    ''' Cancelling the dialog leaves FileName empty and nothing happens; otherwise numPatientBase is
    ''' cleared first.
    ''' </summary>
    Public Sub integrerFluxIdentite()
        ' lecture fichier
        Dim fileText As String
        Dim fd As OpenFileDialog = New OpenFileDialog()

        fd.ShowDialog()
        If fd.FileName.Length = 0 Then Exit Sub
        numPatientBase = ""
        ' This fixed value is what verifierNirINSRecu compares with the trusted-sender list.
        Dim emetteur As String = "_contact@emetteur.example"

        If emetteur.Length = 0 Then Exit Sub
        ' The file is read in full and the stream closed before parsing starts.
        Dim tr As System.IO.FileStream = System.IO.File.Open(fd.FileName, System.IO.FileMode.Open)
        fileText = StreamUtil.GetStandardStringFromStream(tr, False)
        tr.Close()
        integrerFluxIdentiteDeString(fileText, emetteur)
    End Sub


    ''' <summary>
    ''' Stores the identifier received for a patient as the newest StatutINS row: Validee when the
    ''' sender is in the trusted list, Fictive otherwise, while an existing Validee row is kept.
    ''' Returns False only when the DMP database is not open, True in every other completed case.
    ''' </summary>
    Public Function verifierNirINSRecu(num_patient As Integer, patient As CDAReader.clUnePersonne, emetteur As String, Optional flux As Boolean = False) As Boolean
        Dim nr As Boolean = False

        OutilsCommunication.Log("verifierNirINSRecu num_patient = " & num_patient & " ," & patient.nom)
        Dim cleReceptionNir As String = fonctionsCommunes.zerosivide(patient.id)
        Dim cleReceptionOrganisation As String = patient.idOrganisation
        ' A missing sex is inferred from the first character of the identifier, which is compared
        ' as a number: 1 gives M, any other digit F.
        If patient.sexe.Length = 0 Then
            patient.sexe = IIf(Left(cleReceptionNir, 1) = 1, "M", "F")
        End If
        Dim insertionpossible As Boolean = False
        insertionpossible = True

        Dim IniFilename As String = teleservices_dossier_patient.getConfigIniMsSante()
        Dim valeurs As String = Space(255)
        ' The trusted senders are a comma-separated list under [general] emetteursDeConfiance in
        ' the ini file from getConfigIniMsSante; the API returns the number of characters copied,
        ' which cuts the 255-space buffer. Entries are compared whole, so a space after a comma
        ' becomes part of the next entry; Option Compare Text makes the match case-insensitive.
        Dim l As Integer = gereBaseSqlFISIModule.GetPrivateProfileString("general", "emetteursDeConfiance", "", valeurs, 255, IniFilename)
        valeurs = Left(valeurs, l)
        Dim emetteurs() As String = valeurs.Split(",")
        Dim trouve As Boolean = False
        For cnt = 0 To emetteurs.Length - 1
            If emetteurs(cnt) = emetteur Then
                trouve = True
                Exit For
            End If
        Next

        ' Without an open DMP database nothing is written and False is returned.
        If structures_publiques_dmp.dbaseDMP Is Nothing Then
            nr = False
            Exit Function
        End If

        ' Rows are sorted newest DateVerif first, so the status checks below look at the latest
        ' row.
        Dim rectestNirRef As DAO.Recordset = structures_publiques_dmp.dbaseDMP.OpenRecordset("Select * FROM StatutINS WHERE idPatient = " & num_patient & " ORDER BY DateVerif DESC")
        ' Snapshot of the individual before the change, compared later with the refreshed one by
        ' logChangementStatut.
        Dim IndividuActifS As INDIVIDU_INS = teleservices_lib_dmp.getIndividusINS(num_patient)
        Dim creer As Boolean = True
        Dim Statut As statutIdentite
        ' No row yet: a new one is added. It becomes Validee for a trusted sender, and
        ' Fictive otherwise.
        If rectestNirRef.EOF Then
            rectestNirRef.AddNew()
            If trouve Then
                Statut = statutIdentite.Validee
            Else
                Statut = statutIdentite.Fictive    ' reconstitution
            End If
        Else
            Dim nirSauvegarde As String = videsinull(rectestNirRef.Fields("NirIndividu"))
            Dim statutNirSauvegarde As Integer = rectestNirRef.Fields("StatutIns").Value

            ' A Validee row is never overwritten. The function still returns True.
            If rectestNirRef.Fields("StatutIns").Value = statutIdentite.Validee Then

                creer = False
            Else ' mise à jour du statut que l'on soit fictif permanent ou temporaire
                ' insertionpossible is always True at this point, so an existing row that is not
                ' Validee is edited in place. No new row is added.
                If trouve Or insertionpossible Then
                    rectestNirRef.Edit()
                End If

                If trouve Then
                    Statut = statutIdentite.Validee
                Else
                    Statut = statutIdentite.Fictive    ' reconstruction d'un individu.
                End If

            End If
        End If
        If creer And (trouve Or insertionpossible) Then
            ' InsC and NirIndividu both receive the PID-3 id; DateVerif is set to now, so this row
            ' is the newest on the next read.
            rectestNirRef.Fields("idPatient").Value = num_patient
            rectestNirRef.Fields("InsC").Value = cleReceptionNir
            rectestNirRef.Fields("NirIndividu").Value = cleReceptionNir
            rectestNirRef.Fields("StatutIns").Value = Statut
            rectestNirRef.Fields("Nom").Value = patient.nom
            rectestNirRef.Fields("Prenoms").Value = patient.prenoms
            rectestNirRef.Fields("LieuNaissance").Value = videsinothing(patient.adresseNaissance?.lieuInsee)
            rectestNirRef.Fields("Sexe").Value = patient.sexe
            rectestNirRef.Fields("DateVerif").Value = Date.Now
            rectestNirRef.Fields("OID").Value = cleReceptionOrganisation
            rectestNirRef.Update()
            nr = True
            ' The refreshed individual is compared with the earlier snapshot and the status change
            ' is logged.
            Dim NewStatutS = teleservices_lib_dmp.rafraichirIndividusINS(num_patient)
            logChangementStatut(IndividuActifS, NewStatutS, num_patient)

        ElseIf Not creer Then
            nr = True ' si le statut est deja validé on conserve pour la suite de la lecture de l'état

        End If
        rectestNirRef.Close()

        Return nr
    End Function

    ''' <summary>
    ''' Carries the text meant for the user in erreur. The base constructor is called without a
    ''' message, so Message holds the default text and handlers must read erreur.
    ''' </summary>
    Public Class RetourINSException
        Inherits Exception
        Public erreur As String
        Public Sub New(message As String)
            erreur = message

        End Sub
    End Class

End Module
