' Looks up a beneficiary's reimbursement history for a date window through a remote history
' service, then shows the result in a list and in tabbed list views. RunHistorique_Click is the
' centre of the file: it calls Create_Identite first, then Create_Donnees_Histo and Create_Bam,
' which share that identity object. Create_Donnees_Histo in turn calls CreateCertificat,
' Create_Donnees_Vitales and Create_Donnees_Porteur. It then sends the request and checks the
' reply in a fixed order before filling the lists. Every builder reads the ServiceCommon fields,
' so HRForm_Load must initialise them before any query runs, and checking RadioButton2 at the end
' of the load starts the first query. Option Compare Text makes every string "=", "<>" and Select
' Case comparison in this file case-insensitive.
Option Compare Text

Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Security.Cryptography.X509Certificates

Imports structures_publiques_services
Imports TLSi_AssertionLibrary
Imports System.Xml
Imports structures_publiques_generalesVB
Imports structures_publiques_generales
Imports structures_publiques_cartevitale
Imports structures_publiques_lecteur
Imports structures_publiques_cps


Imports Teleservices.DCIService

Partial Public Class HRForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Completeness warning taken from the reply in RunHistorique_Click; it is appended to the
    ''' empty-history popup and shown on its own after the lists are filled.
    ''' </summary>
    Dim messagecompletude As String = ""
    ''' <summary>
    ''' Request number written as eight zero-padded digits in the DEB and FIN log lines, so 0 is
    ''' written as 00000000.
    ''' </summary>
    Dim noreq As Long = 0


    ''' <summary>
    ''' Holds the last line built for the FisiHRI.log file before it is appended.
    ''' </summary>
    Dim messagelog As String = ""

    ''' <summary>
    ''' True while HRForm_Load runs and set to False at its last step.
    ''' </summary>
    Private loadingForm As Boolean = True
    ''' <summary>
    ''' Chooses the ApCV path. It triggers the expiry check in HRForm_Load, is passed negated as the
    ''' first argument of common_service_initialization, and when it is False the stored ApCV
    ''' identifier is emptied before the call.
    ''' </summary>
    Public avecAPCV As Boolean

    ''' <summary>
    ''' Turns the seven checkboxes into subject codes in a fixed order, growing the array by one
    ''' slot for each checked box. For example, CheckBox2 and CheckBox5 give an array of two
    ''' entries, "RD" then "IJ". When no box is checked the array stays Nothing. The validity window
    ''' comes from the two date pickers.
    ''' </summary>
    Public Function CreateCertificat() As ServiceHR.RequetePersonneSujetCertificat
        Dim cert As New ServiceHR.RequetePersonneSujetCertificat
        Dim c As ServiceHR.RequetePersonneSujetCertificatObjet
        Dim objet() As ServiceHR.RequetePersonneSujetCertificatObjet = Nothing
        Dim obI As Integer = 0
        If Me.CheckBox1.Checked Then
            c = New ServiceHR.RequetePersonneSujetCertificatObjet
            c.Code = "AM"
            ' ReDim Preserve keeps the entries already stored while adding index obI as the new
            ' last slot, and obI always equals the number of filled entries.
            ReDim Preserve objet(obI)
            objet(obI) = c
            obI = obI + 1
        End If

        If Me.CheckBox2.Checked Then
            c = New ServiceHR.RequetePersonneSujetCertificatObjet
            c.Code = "RD"
            ReDim Preserve objet(obI)
            objet(obI) = c
            obI = obI + 1
        End If

        If Me.CheckBox3.Checked Then
            c = New ServiceHR.RequetePersonneSujetCertificatObjet
            c.Code = "LB"
            ReDim Preserve objet(obI)
            objet(obI) = c
            obI = obI + 1
        End If

        If Me.CheckBox4.Checked Then
            c = New ServiceHR.RequetePersonneSujetCertificatObjet
            c.Code = "OF"
            ReDim Preserve objet(obI)
            objet(obI) = c
            obI = obI + 1
        End If

        If Me.CheckBox5.Checked Then
            c = New ServiceHR.RequetePersonneSujetCertificatObjet
            c.Code = "IJ"
            ReDim Preserve objet(obI)
            objet(obI) = c
            obI = obI + 1
        End If

        If Me.CheckBox6.Checked Then
            c = New ServiceHR.RequetePersonneSujetCertificatObjet
            c.Code = "CP"
            ReDim Preserve objet(obI)
            objet(obI) = c
            obI = obI + 1
        End If
        If Me.CheckBox7.Checked Then
            c = New ServiceHR.RequetePersonneSujetCertificatObjet
            c.Code = "TR"
            ReDim Preserve objet(obI)
            objet(obI) = c
            obI = obI + 1
        End If

        ' Stays Nothing when no checkbox is checked, so the request then carries no subject codes.
        cert.Objet = objet
        Dim validite As New ServiceHR.RequetePersonneSujetCertificatValidite
        ' RunHistorique_Click copies these same picker values again after the request is
        ' serialized to file.
        validite.Debut = Me.DateDebut.Value
        validite.Fin = Me.DateFin.Value
        cert.Validite = validite

        Return cert
    End Function
    ''' <summary>
    ''' Builds the card-holder block from the ServiceCommon name fields and the national identifier
    ''' with its type. RunHistorique_Click joins the same two identifier fields to form the sender
    ''' string.
    ''' </summary>
    Public Function Create_Donnees_Porteur() As ServiceHR.type_porteur
        Dim porteur As New ServiceHR.type_porteur
        porteur.nomPatronymique = ServiceCommon.nom_patronymique
        porteur.prenomUsuel = ServiceCommon.prenom_beneficiaire
        Dim caractNationales As New ServiceHR.type_caracteristiquesNationales
        Dim idNational As New ServiceHR.type_identifiantNational
        idNational.Value = ServiceCommon.id_National
        idNational.type = ServiceCommon.type_Id_National
        caractNationales.identifiantNational = idNational
        porteur.caracteristiquesNationales = caractNationales
        Return porteur
    End Function
    ''' <summary>
    ''' Builds the beneficiary identity. The certified NIR block is added only when a beneficiary
    ''' NIR is present, and the name and birth date always come from ServiceCommon. Date strings are
    ''' split by position: characters 1 to 4, 5 to 6 and 7 to 8 are joined with hyphens, so
    ''' "12345678" becomes "1234-56-78".
    ''' </summary>
    Public Function Create_Identite() As ServiceHR.type_identite
        Dim identite As New ServiceHR.type_identite
        If (ServiceCommon.NIR_Beneficiaire.Length > 0) Then
            identite.NIRcertifie = New ServiceHR.type_NIRcertifie
            identite.NIRcertifie.Value = ServiceCommon.NIR_Beneficiaire
            If (ServiceCommon.NIR_Beneficiaire = "") Then
                identite.NIRcertifie.cle = ""
            Else
                identite.NIRcertifie.cle = ServiceCommon.Cle_NIR_Beneficiaire
            End If
            ' An empty certification date sets dateCertificationSpecified to False, which makes
            ' the XML serializer leave the element out. Otherwise the split string goes through
            ' CDate, which throws on a value that is not a valid date.
            If ServiceCommon.date_Certification_NIR.Length = 0 Then
                identite.NIRcertifie.dateCertificationSpecified = False
            Else
                identite.NIRcertifie.dateCertification = CDate(Mid(ServiceCommon.date_Certification_NIR, 1, 4) & "-" & Mid(ServiceCommon.date_Certification_NIR, 5, 2) & "-" & Mid(ServiceCommon.date_Certification_NIR, 7, 2))
                identite.NIRcertifie.dateCertificationSpecified = True
            End If
        End If
        identite.nomDetaille = New ServiceHR.type_nomDetaille
        identite.nomDetaille.prenom = ServiceCommon.prenom_beneficiaire
        identite.nomDetaille.nomUsuel = ServiceCommon.nom_usuel
        identite.nomDetaille.nomFamille = ServiceCommon.nom_patronymique

        identite.dateNaissance = New ServiceHR.type_naissance
        ' The birth date is kept as a hyphenated string and is not parsed. Mid returns shorter or
        ' empty pieces when the source string is shorter than eight characters.
        identite.dateNaissance.Value = Mid(ServiceCommon.Date_Naissance, 1, 4) & "-" & Mid(ServiceCommon.Date_Naissance, 5, 2) & "-" & Mid(ServiceCommon.Date_Naissance, 7, 2)
        identite.dateNaissance.rang = ServiceCommon.rang
        Return identite
    End Function
    ''' <summary>
    ''' Wraps the paying-organism codes, the insured person's NIR and key, and the identity built by
    ''' Create_Identite into the card-data block. The identity object is stored as it is, so this
    ''' block and Create_Bam read the same instance.
    ''' </summary>
    Public Function Create_Donnees_Vitales(ByRef identite As ServiceHR.type_identite) As ServiceHR.type_donnees_vitale
        Dim vitale As New ServiceHR.type_donnees_vitale
        vitale.niveau = "01.00"

        Dim assure As New ServiceHR.type_contratAMO
        Dim organisme As New ServiceHR.type_organisme
        organisme.codeRegime = ServiceCommon.Code_Regime
        organisme.codeCaisse = ServiceCommon.Code_Caisse
        organisme.codeCentre = ServiceCommon.Code_Centre

        assure.organismeAMO = organisme


        Dim matricule As New ServiceHR.type_NIR_cle_required
        matricule.Value = ServiceCommon.NIR_Assure
        matricule.cle = ServiceCommon.Cle_NIR_Assure
        assure.matriculeAssure = matricule
        vitale.contratAMO = assure

        Dim benef As New ServiceHR.type_beneficiaire
        benef.identite = identite
        vitale.beneficiaire = benef

        Return vitale
    End Function
    ''' <summary>
    ''' Builds the BAM context sent next to the request. Each call gets a new Guid and the current
    ''' time, so every request has its own Id. The beneficiary's birth date is read from identite,
    ''' so Create_Identite must run before this method.
    ''' </summary>
    Public Function Create_Bam(ByRef identite As ServiceHR.type_identite, emetteur As String) As ContexteBAM
        Dim contextebam As New ContexteBAM
        contextebam.Version = "01_02"
        ' A new Guid on each call keeps the context Id unique from one request to the next.
        contextebam.Id = System.Guid.NewGuid.ToString
        contextebam.Temps = Date.Now

        contextebam.Emetteur = emetteur

        contextebam.COUVERTURE = New Couverture
        contextebam.COUVERTURE.GrandRegime = ServiceCommon.Code_Regime
        contextebam.COUVERTURE.Organisme = ServiceCommon.Code_Caisse
        contextebam.COUVERTURE.CodeCentre = ServiceCommon.Code_Centre

        contextebam.COUVERTURE.ASSURE = New Assure
        contextebam.COUVERTURE.ASSURE.Id = New NIR
        contextebam.COUVERTURE.ASSURE.Id.Num = ServiceCommon.NIR_Assure
        contextebam.COUVERTURE.ASSURE.Id.Cle = ServiceCommon.Cle_NIR_Assure

        contextebam.COUVERTURE.BENEFICIAIRE = New Beneficiaire
        contextebam.COUVERTURE.BENEFICIAIRE.DateNai = identite.dateNaissance.Value
        contextebam.COUVERTURE.BENEFICIAIRE.Rang = ServiceCommon.rang
        ' The beneficiary NIR block is added only for a non-empty NIR, and its certification date
        ' uses the same yyyyMMdd split and Specified flag as Create_Identite.
        If ServiceCommon.NIR_Beneficiaire <> "" Then
            contextebam.COUVERTURE.BENEFICIAIRE.Nir = New NIRCertifie
            contextebam.COUVERTURE.BENEFICIAIRE.Nir.Num = ServiceCommon.NIR_Beneficiaire
            contextebam.COUVERTURE.BENEFICIAIRE.Nir.Cle = ServiceCommon.Cle_NIR_Beneficiaire
            If (ServiceCommon.date_Certification_NIR.Length = 0) Then
                contextebam.COUVERTURE.BENEFICIAIRE.Nir.DateCertificationSpecified = False
            Else
                contextebam.COUVERTURE.BENEFICIAIRE.Nir.DateCertification = CDate(Mid(ServiceCommon.date_Certification_NIR, 1, 4) & "-" & Mid(ServiceCommon.date_Certification_NIR, 5, 2) & "-" & Mid(ServiceCommon.date_Certification_NIR, 7, 2))
                contextebam.COUVERTURE.BENEFICIAIRE.Nir.DateCertificationSpecified = True
            End If
        End If

        Return contextebam
    End Function

    ''' <summary>
    ''' Assembles the full consultation request from the certificate, card data and card-holder
    ''' blocks, with fixed version and profile strings. The function code set here is the value
    ''' RunHistorique_Click later requires the reply's Fonction to match.
    ''' </summary>
    Public Function Create_Donnees_Histo(ByRef identite As ServiceHR.type_identite) As ServiceHR.type_consulterHR
        Dim donnees_Histo As New ServiceHR.type_consulterHR
        Dim RequetePersonne As New ServiceHR.RequetePersonne
        RequetePersonne.PGMD_Version = "1.4"
        RequetePersonne.PGMD_Profil = "WPSREQ"

        RequetePersonne.Profil_Version = "1.7"
        ' RunHistorique_Click replaces this date with Date.Now after the request has been written
        ' to testHisto.xml.
        RequetePersonne.Date = Date.Today
        RequetePersonne.Fonction = New ServiceHR.Simple_Code
        RequetePersonne.Fonction.Value = "53"
        Dim requetePersonneSujet As New ServiceHR.RequetePersonneSujet
        ' Reads the checkboxes and date pickers at the moment of the call.
        requetePersonneSujet.Certificat = CreateCertificat()

        RequetePersonne.Sujet = requetePersonneSujet
        donnees_Histo.RequetePersonne = RequetePersonne

        donnees_Histo.donneesVitale = Create_Donnees_Vitales(identite)


        ' Card-holder block at level "01.00", filled by Create_Donnees_Porteur.
        Dim CPS As New ServiceHR.type_donnees_CPS
        CPS.niveau = "01.00"
        CPS.porteur = Create_Donnees_Porteur()

        donnees_Histo.donneesCPS = CPS

        Return donnees_Histo
    End Function


    ''' <summary>
    ''' Returns True when the reply has no ContexteMA. Otherwise it walks each context and compares
    ''' its Nature with the seven codes CreateCertificat can send. A context whose Nature is Nothing
    ''' throws here, and the general handler in RunHistorique_Click catches it.
    ''' </summary>
    Public Function hasActesDemandes(ByRef donnees_Histo_Response As ServiceHR.type_consulterHRResponse) As Boolean
        If donnees_Histo_Response.CURMED.ContexteMA Is Nothing Then
            Return True
        End If
        For Each ctxMA As ServiceHR.CURMEDContexteMA In donnees_Histo_Response.CURMED.ContexteMA
            ' Under Option Compare Text, a reply code in lower case also matches these values.
            If (ctxMA.Nature.Value <> "AM" AndAlso ctxMA.Nature.Value <> "OF" AndAlso ctxMA.Nature.Value <> "LB" AndAlso ctxMA.Nature.Value <> "RD" AndAlso ctxMA.Nature.Value <> "IJ" AndAlso ctxMA.Nature.Value <> "CP" AndAlso ctxMA.Nature.Value <> "TR") Then
            End If
        Next


        Return True
    End Function
    ''' <summary>
    ''' Checks the first context whose Nature is "OF". Within each dispensed item, the Delivre
    ''' labels must include both a CIP or UCD code and a DCI code, or neither. For example, labels
    ''' {"CIP","DCI"} pass, {"UCD"} alone returns False, and an empty list passes. A For Each over
    ''' an Execution, PrestationFacturee, DetailDePrestation or Delivre collection that is Nothing
    ''' throws, and the caller's general handler catches it.
    ''' </summary>
    Public Function VerifierPresenceCodeDCI(ByRef donnees_Histo_Response As ServiceHR.type_consulterHRResponse) As Boolean
        If donnees_Histo_Response.CURMED.ContexteMA Is Nothing Then
            Return True
        End If
        For Each ctxMA As ServiceHR.CURMEDContexteMA In donnees_Histo_Response.CURMED.ContexteMA
            If (ctxMA.Nature.Value = "OF") Then
                For Each ex As ServiceHR.CURMEDContexteMAExecution In ctxMA.Execution
                    For Each ctx As ServiceHR.CURMEDContexteMAExecutionPrestationFacturee In ex.PrestationFacturee
                        For Each drug As ServiceHR.CURMEDContexteMAExecutionPrestationFactureeDetailDePrestation In ctx.DetailDePrestation

                            Dim aDCI As Boolean = False
                            Dim acodeCIP_UCD As Boolean = False

                            For Each dci As ServiceHR.CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre In drug.Delivre
                                ' A label of either "CIP" or "UCD" counts as a product code; any
                                ' other label except "DCI" is ignored.
                                If (dci.L = "CIP" Or dci.L = "UCD") Then
                                    acodeCIP_UCD = True
                                ElseIf (dci.L = "DCI") Then
                                    aDCI = True
                                End If
                            Next

                            If (acodeCIP_UCD = True And aDCI = False) Then
                                Return False
                            Else
                                If (acodeCIP_UCD = False And aDCI = True) Then
                                    Return False
                                End If
                            End If

                        Next
                    Next
                Next
                ' Returning here means contexts after the first "OF" one are not inspected.
                Return True
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Runs one consultation. It rejects a start date later than now, builds the request objects,
    ''' initialises the shared service layer, calls the service and writes both request and reply to
    ''' XML files. It then checks the reply: function code, then date, then requested acts, then DCI
    ''' codes. Each failed check or caught exception logs or shows a popup, resets the cursor and
    ''' leaves. Only when every check passes does it go on to fill the lists after the Try block.
    ''' </summary>
    Private Sub RunHistorique_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunHistorique.Click
        ' A negative result means the chosen start is later than the current date and time.
        If (Date.Compare(Date.Now, Me.DateDebut.Value) < 0) Then
            teleservices_librairie.afficherPopUp("Erreur : la date de début est après la date actuelle", PopupErreurType.ARRET_EMERGENCE, "")
        Else
            Try
                If ServiceCommon.nom_patronymique = "" Then
                    ' This writes into the shared ServiceCommon field, so the card-holder block,
                    ' the identity's family name and later form loads all see the substituted
                    ' name.
                    ServiceCommon.nom_patronymique = ServiceCommon.nom_usuel ' si rien, ls nom patronymique est nommusuel
                End If
                ' The same address from AdresseLPS() gives both the binding and the endpoint.
                Dim hrService As New ServiceHR.HRServiceClient(LiaisonTeleservice(AdresseLPS()), New EndpointAddress(AdresseLPS()))
                Dim sHeader As SecurityHeaderType = New SecurityHeaderType()
                Dim LPSContext As ContexteLPS
                ' With a test card, a different application identifier and version string go into
                ' the LPS context. Both branches send the same national identifier and version
                ' counter.
                If (structures_publiques_cps.carte_de_test) Then
                    LPSContext = ServiceCommon.CreateContexteLPS(
                        ServiceCommon.type_Id_National + ServiceCommon.id_National, "TRANSCAM", "ID_LPS_TEST_PLACEHOLDER", "2.07", ServiceCommon.versiontc)
                Else
                    LPSContext = ServiceCommon.CreateContexteLPS(
                        ServiceCommon.type_Id_National + ServiceCommon.id_National, "TRANSCAM", "ID_LPS_PLACEHOLDER", "2.15", ServiceCommon.versiontc)
                End If
                ' The identity must exist before Create_Donnees_Histo and Create_Bam, which both
                ' take this same instance.
                Dim identite As ServiceHR.type_identite = Create_Identite()
                Dim donnees_Histo As ServiceHR.type_consulterHR = Create_Donnees_Histo(identite)
                Dim contextebam As ContexteBAM = Create_Bam(identite, ServiceCommon.type_Id_National + ServiceCommon.id_National)
                Me.List_Histo.Items.Clear()
                Me.List_Histo.Refresh()
                ' Appends a line such as "<date>;<time>;REQUETE;DEB;00000000"; the True argument
                ' to WriteAllText appends rather than overwrites.
                messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";DEB;" & Format(noreq, "00000000") & vbCrLf
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiHRI.log", messagelog, True)
                DeclareCS32.GetPrivateProfileInt("FisiHRI", "tracexmlrq", 0, tcecini)
                ' The request is written to file before the next lines change its date and
                ' validity, so the file holds Date.Today from Create_Donnees_Histo rather than the
                ' Date.Now that is sent.
                ServiceCommon.SerializeToFile(Application.StartupPath & "/TLSI/testHisto.xml", donnees_Histo, "http://www.InterRegimes.fr/HR5")
                ' Taken before the call; the reply's CURMED.Date must equal this value exactly or
                ' the date check rejects the reply.
                Dim dateNow As Date = Date.Today

                If (donnees_Histo IsNot Nothing) Then
                    If (donnees_Histo.RequetePersonne IsNot Nothing) Then
                        donnees_Histo.RequetePersonne.Date = Date.Now

                        Dim yearpast As New TimeSpan(364, 0, 0, 0)
                        donnees_Histo.RequetePersonne.Sujet.Certificat.Validite.Debut = DateDebut.Value
                        donnees_Histo.RequetePersonne.Sujet.Certificat.Validite.Fin = DateFin.Value
                        Console.WriteLine("\nConsulterHR : date={0} - début={1}, fin={2}",
                                          donnees_Histo.RequetePersonne.Date.ToString,
                                          donnees_Histo.RequetePersonne.Sujet.Certificat.Validite.Debut.ToString,
                                          donnees_Histo.RequetePersonne.Sujet.Certificat.Validite.Fin.ToString)
                    Else
                        Console.WriteLine("RequetePersonne null")
                    End If
                End If

                ' sans contexte ApCV (aucun lu depuis le démarrage), il n'y a pas d'identifiant à vider ni à transmettre
                If Not avecAPCV AndAlso ApcvService.lastContextAPCV IsNot Nothing Then 'si on ne fonctionne pas avec l'APCV
                    ApcvService.lastContextAPCV.Identifiant = "" ' on met cet identifiant vide pour pouvoir obtenir un vrai avec AUTH_CPS et CPS
                    'on appelera donc l'APCV lors du verrouillage via CPS
                    'sinon l'identification CPS est bypassée et si l'APCV est locké, il échouera
                End If


                ' Prepares the shared service layer with the card data, the endpoint and the ApCV
                ' identifier, or "" when no ApCV context exists. The serial number is left-padded
                ' with zeros to 12 characters, so "123" becomes "000000000123". A False result
                ' stops the run here, before any service call.
                If Not ServiceCommon.common_service_initialization(
                    Not avecAPCV,
                    "",
                     ServiceCommon.Code_specialite,
                    ServiceCommon.type_Id_National + ServiceCommon.id_National,
                    ServiceCommon.numserie.PadLeft(12, "0"c),
                    ServiceCommon.compteur,
                    G_resCPS,
                    G_resVitale, hrService.Endpoint, "", If(ApcvService.lastContextAPCV Is Nothing, "", ApcvService.lastContextAPCV.Identifiant)) Then
                    Me.Cursor = Cursors.Default
                    Exit Sub

                End If
                ' The reply is stored in donnees_Histo_Response, which
                ' TabControl1_SelectedIndexChanged also reads each time a tab is refilled. Each
                ' call gets a new message ID.
                donnees_Histo_Response = hrService.ConsulterHistorique(LPSContext, contextebam, sHeader,
                                                                           ServiceCommon.CreateMessageID, donnees_Histo)


                ' The reply is written to file before it is checked, so the file also exists for
                ' replies that are rejected below.
                ServiceCommon.SerializeToFile(Application.StartupPath & "/TLSI/ConsulterHRResponse.xml", donnees_Histo_Response, "http://www.InterRegimes.fr/HR5")
                ' A reply without CURMED or Fonction throws here and ends up in the general
                ' Exception handler.
                If donnees_Histo_Response.CURMED.Fonction.Value = donnees_Histo.RequetePersonne.Fonction.Value Then
                    If donnees_Histo_Response.CURMED.Date = dateNow Then
                        If (hasActesDemandes(donnees_Histo_Response)) Then

                            If VerifierPresenceCodeDCI(donnees_Histo_Response) Then
                                ' The FIN line is logged only after all four checks pass, so a DEB
                                ' line without a matching FIN marks a failed or rejected run.
                                messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";FIN;" & Format(noreq, "00000000") & vbCrLf
                                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiHRI.log", messagelog, True)

                                ' Only the first Completude entry is read. Its start and end
                                ' dates, when flagged as specified, replace the picker values so
                                ' the window shown matches the one the service reports.
                                If donnees_Histo_Response.CURMED.Completude Is Nothing Then
                                    messagecompletude = ""
                                Else
                                    If donnees_Histo_Response.CURMED.Completude(0).DebutSpecified Then
                                        DateDebut.Value = donnees_Histo_Response.CURMED.Completude(0).Debut
                                    End If

                                    If donnees_Histo_Response.CURMED.Completude(0).FinSpecified Then
                                        DateFin.Value = donnees_Histo_Response.CURMED.Completude(0).Fin
                                    End If

                                    If donnees_Histo_Response.CURMED.Completude(0).Q IsNot Nothing Then
                                        Dim DebutCompletude As String = Format(donnees_Histo_Response.CURMED.Completude(0).Debut, "dd/MM/yyyy")
                                        Dim FinCompletude As String = Format(donnees_Histo_Response.CURMED.Completude(0).Fin, "dd/MM/yyyy")
                                        Dim qualification As String = donnees_Histo_Response.CURMED.Completude(0).Q
                                        ' Known qualifications are replaced by French sentences,
                                        ' matched case-insensitively, so "absent" also matches.
                                        ' Any other value is shown as returned.
                                        Select Case qualification
                                            Case "Absent"
                                                qualification = "Les données sont en partie absentes"
                                            Case "Present", "Présent"
                                                qualification = "Les données sont seulement présentes"
                                        End Select
                                        ' The leading line break lets this text follow the
                                        ' empty-history message directly.
                                        messagecompletude = vbCrLf & "(Attention! Pour des raisons techniques, les données retournées peuvent être incomplètes)" & vbCrLf & qualification
                                        If DebutCompletude.Length > 0 Then
                                            messagecompletude &= " du " & DebutCompletude & " au " & FinCompletude
                                        End If
                                    End If
                                End If
                            Else
                                ' ce cas arrive très exceptionnellemnt e pour des raisons techniques.
                                ' sauf que l' on pas la possibilite d' appeler DCI dans HR car il  faut être acteur de la délivrance.
                                ' dans le cas, on ne peut averti ( ce qui serai mieux) à la place de l' arret d ela pharmacieD

                                teleservices_librairie.afficherPopUp("Erreur : un ou des medicaments ne possèdent pas de code DCI", PopupErreurType.ARRET_EMERGENCE, "")
                                Me.Cursor = Cursors.Default
                                Exit Sub
                            End If


                        Else

                            teleservices_librairie.afficherPopUp("Erreur : les actes demandés dans la requête ne correspondent pas", PopupErreurType.ARRET_EMERGENCE, "")
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If
                    Else
                        teleservices_librairie.afficherPopUp("Erreur : la date de la réponse ne correspond pas à la date de la requête", PopupErreurType.ARRET_EMERGENCE, "")
                        Me.Cursor = Cursors.Default
                        Exit Sub


                    End If
                Else
                    teleservices_librairie.afficherPopUp("Erreur : le type de la réponse ne correspond pas au type de la requête", PopupErreurType.ARRET_EMERGENCE, "")
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If


            Catch ex As FaultException
                ' GetMessageFault returns the message and fills st through its ByRef parameter,
                ' and both are appended to the log.
                Dim st As String = ""
                messagelog = ServiceCommon.GetMessageFault(ex, st)

                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiHRI.log", messagelog & vbCrLf & st, True)
                teleservices_librairie.afficherPopUp(messagelog, PopupErreurType.ARRET_EMERGENCE, "")

                Me.Cursor = Cursors.Default
                Exit Sub
            Catch ex As System.Web.Services.Protocols.SoapException
                ' Logs an ERR line with the same timestamp layout as the DEB and FIN lines, then
                ' shows the SOAP message with its subcode name.
                messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";ERR;" & ex.Message & vbCrLf
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiHRI.log", messagelog, True)
                teleservices_librairie.afficherPopUp("Erreur lors de l'appel " & vbCrLf & ex.Message & " (" & ex.SubCode.Code.Name & ")", PopupErreurType.ARRET_EMERGENCE, "")
                Me.Cursor = Cursors.Default
                Exit Sub
            Catch tlsError As TLSi_AssertionLibrary.AssertionException
                ' Assertion errors from the TLSi library show their Source as well as the message.
                messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";ERR;" & tlsError.Message & vbCrLf
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiHRI.log", messagelog, True)
                teleservices_librairie.afficherPopUp("Erreur lors de l'appel " & vbCrLf & tlsError.Message & vbCrLf & "tlsiError.Source = " & tlsError.Source, PopupErreurType.ARRET_EMERGENCE, "")
                Me.Cursor = Cursors.Default
                Exit Sub
            Catch ex As Exception
                ' Catches everything else, including null references from missing parts of the
                ' reply during the checks above.
                messagelog = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";" & "REQUETE" & ";ERR;" & ex.Message & vbCrLf
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiHRI.log", messagelog, True)
                teleservices_librairie.afficherPopUp("Erreur lors de l'appel " & vbCrLf & ex.Message, PopupErreurType.ARRET_EMERGENCE, "")
                Me.Cursor = Cursors.Default
                Exit Sub
            End Try


            ' Reached only when the Try block ends without Exit Sub, which means every check on
            ' the reply passed.
            If donnees_Histo_Response.CURMED.ContexteMA Is Nothing Then
                teleservices_librairie.afficherPopUp("L'historique est vide pour ces dates" & messagecompletude, PopupErreurType.ARRET_EMERGENCE, "")
            Else
                ' Hospital dates are processed before the lists are filled. The tab handler is
                ' then called directly, with Nothing as its event arguments, to refill whichever
                ' tab is currently selected.
                HRI.HRIdateshospitalisation(donnees_Histo_Response)
                hriremplirliste(donnees_Histo_Response, Me.List_Histo)
                Call TabControl1_SelectedIndexChanged(Me.TabControl1, Nothing)
            End If

            If messagecompletude <> "" Then
                teleservices_librairie.afficherPopUp(messagecompletude, PopupErreurType.ARRET_EMERGENCE, "")
            End If
        End If
        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Checks whether the ApCV context is still valid and offers to authenticate again, then builds
    ''' the teleservice structure from the card or the ApCV. It restores the window position and
    ''' column widths from INI files and fills the header label. Checking RadioButton2 as the last
    ''' step but one starts the first twelve-month query.
    ''' </summary>
    Private Sub HRForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        loadingForm = True
        If avecAPCV Then
            Dim authApcV As Boolean = False
            ' No context, or a non-positive number of seconds until DateFinValidite, means the ApCV
            ' context has expired. If the user answers No, loading continues with the context as
            ' it is.
            If ApcvService.lastContextAPCV Is Nothing OrElse DateDiff(DateInterval.Second, DateTime.UtcNow, ApcvService.lastContextAPCV.DateFinValidite) <= 0 Then
                If MsgBox("Données de l'ApCV périmées, voulez vous recommencer l'authentification ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    authApcV = True
                End If
            End If
            ' If the authentication dialog does not report success, the load stops here. The
            ' service structures are then not initialised, no query runs, and loadingForm stays
            ' True.
            If authApcV Then
                Dim fenetreAPCV As New FrmAuthentificationAppliCarteVitale
                fenetreAPCV.ShowDialog()

                If fenetreAPCV.succes Then
                Else
                    Exit Sub
                End If
                accesAPCV.appelAUTH_APCV(accesAPCV._tokenVitale, Nothing, Nothing, True, False)
            End If
        End If

        ' With neither a Vitale card present nor ApCV, this default structure is passed on to
        ' InitialiserServiceDeStructure unchanged.
        Dim apptlsi As New AppelTeleserviceStructure

        If (vitale_presente Or avecAPCV) Then
            ' The counter must be copied before InitialiserStructureTeleservice, which builds the
            ' structure from the shared ServiceCommon values.
            ServiceCommon.compteur = CVcompteur
            apptlsi = ServiceCommon.InitialiserStructureTeleservice(benec, True) 'faux =lecture carte en accès libre
        End If
        ServiceCommon.InitialiserServiceDeStructure(apptlsi)
        ' Nested lookups: the value in FISIHRI.ini in the startup folder wins. Otherwise the value
        ' from the tcecini file is used, and 0 if that is also absent.
        Me.Left = DeclareCS32.GetPrivateProfileInt("HRSERVICE", "left", DeclareCS32.GetPrivateProfileInt("HRSERVICE", "left", 0, tcecini), Application.StartupPath & "\FISIHRI.ini")
        Me.Top = DeclareCS32.GetPrivateProfileInt("HRSERVICE", "top", DeclareCS32.GetPrivateProfileInt("HRSERVICE", "top", 0, tcecini), Application.StartupPath & "\FISIHRI.ini")
        ' Each loop bound matches the column count of its list view: eight columns here, so
        ' indexes 0 to 7. A list view with fewer columns would throw an out-of-range error.
        For i As Integer = 0 To 7 Step 1
            ListView1.Columns(i).Width = DeclareCS32.GetPrivateProfileInt("LISTVIEW1", "colwidth" & Format(i, "#0"), ListView1.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next

        For i As Integer = 0 To 6 Step 1
            ListView2.Columns(i).Width = DeclareCS32.GetPrivateProfileInt("LISTVIEW2", "colwidth" & Format(i, "#0"), ListView2.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i As Integer = 0 To 6 Step 1
            ListView3.Columns(i).Width = DeclareCS32.GetPrivateProfileInt("LISTVIEW3", "colwidth" & Format(i, "#0"), ListView3.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i As Integer = 0 To 7 Step 1
            ListView4.Columns(i).Width = DeclareCS32.GetPrivateProfileInt("LISTVIEW4", "colwidth" & Format(i, "#0"), ListView4.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i As Integer = 0 To 3 Step 1
            ListView5.Columns(i).Width = DeclareCS32.GetPrivateProfileInt("LISTVIEW5", "colwidth" & Format(i, "#0"), ListView5.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i As Integer = 0 To 4 Step 1
            ListView6.Columns(i).Width = DeclareCS32.GetPrivateProfileInt("LISTVIEW6", "colwidth" & Format(i, "#0"), ListView6.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next
        For i As Integer = 0 To 4 Step 1
            ListView7.Columns(i).Width = DeclareCS32.GetPrivateProfileInt("LISTVIEW7", "colwidth" & Format(i, "#0"), ListView7.Columns(i).Width, Application.StartupPath & "\FISIHRI.ini")
        Next

        ' A blank family name falls back to the usual name, the same rule RunHistorique_Click
        ' applies before sending.
        Me.Label4.Text = IIf(ServiceCommon.nom_patronymique <> "", ServiceCommon.nom_patronymique, ServiceCommon.nom_usuel) & " " & ServiceCommon.prenom_beneficiaire & "  données issues des base de l'assurance maladie (régime " & ServiceCommon.Code_Regime & ")"
        Me.T_CurrentDate.Text = Date.Today.ToShortDateString
        ' Checking RadioButton2 raises its CheckedChanged event when the state changes, which sets
        ' a twelve-month window and runs the query while loadingForm is still True.
        Me.RadioButton2.Checked = True
        loadingForm = False
    End Sub


    ''' <summary>
    ''' Six-month window: the end is today and the start is the day after the same date six months
    ''' back, then the query runs at once.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged

        If (RadioButton1.Checked) Then
            ' Converting through the short-date string drops the time part, so the end date is
            ' today at midnight.
            DateFin.Value = CDate(Date.Today.ToShortDateString)
            DateDebut.Value = DateAdd(DateInterval.Day, 1, DateAdd(DateInterval.Month, -6, Today))

            RunHistorique_Click(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same as RadioButton1_CheckedChanged but with a twelve-month window, the start being the day
    ''' after the same date a year back.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged


        If RadioButton2.Checked Then
            DateFin.Value = CDate(Date.Today.ToShortDateString)
            DateDebut.Value = DateAdd(DateInterval.Day, 1, DateAdd(DateInterval.Month, -12, Today))
            RunHistorique_Click(Me, Nothing)
        End If
    End Sub

    Private Sub TabControl1_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControl1.Selected

    End Sub

    ''' <summary>
    ''' Maps tab indexes 0 to 6 to ListView1 to ListView7 and refills the selected one from the
    ''' stored reply. Any other index does nothing. RunHistorique_Click also calls it directly after
    ''' a successful query.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case Me.TabControl1.SelectedIndex
            Case 0
                hriremplirlistview(Me.TabControl1.SelectedIndex, donnees_Histo_Response, ListView1, False)
            Case 1
                hriremplirlistview(Me.TabControl1.SelectedIndex, donnees_Histo_Response, ListView2, False)

            Case 2
                hriremplirlistview(Me.TabControl1.SelectedIndex, donnees_Histo_Response, ListView3, False)
            Case 3 'actes de medicament
                hriremplirlistview(Me.TabControl1.SelectedIndex, donnees_Histo_Response, ListView4, False)


            Case 4 'arrêts indemnisés
                hriremplirlistview(Me.TabControl1.SelectedIndex, donnees_Histo_Response, ListView5, False)
            Case 5
                hriremplirlistview(Me.TabControl1.SelectedIndex, donnees_Histo_Response, ListView6, False)

            Case 6
                hriremplirlistview(Me.TabControl1.SelectedIndex, donnees_Histo_Response, ListView7, False)

            Case Else
        End Select
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged


    End Sub

    ''' <summary>
    ''' Dir returns an empty string when the log file does not exist, and in that case a popup is
    ''' shown instead of opening Notepad.
    ''' </summary>
    Private Sub VisualiserLeLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisualiserLeLogToolStripMenuItem.Click
        If (Dir(Application.StartupPath & "\TLSI\FISIHRI.log") <> "") Then
            System.Diagnostics.Process.Start("notepad.exe", Application.StartupPath & "\TLSI\FISIHRI.log")
        Else
            teleservices_librairie.afficherPopUp("Log absent", PopupErreurType.ARRET_EMERGENCE, "")
        End If

    End Sub

    Private Sub ListView3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView3.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' hospind receives the one-based position of the first selected row, so the first row gives 1,
    ''' before the detail dialog opens modally. A click with no selected row throws on
    ''' SelectedIndices(0).
    ''' </summary>
    Private Sub ListView6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView6.Click
        hospind = Me.ListView6.SelectedIndices(0) + 1
        Dim frm2 As New Teleservices.Frm2HriService
        frm2.ShowDialog()
    End Sub

    Private Sub ListView6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView6.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' This menu item closes the form.
    ''' </summary>
    Private Sub FichierToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FichierToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows a fixed title with the running application's version.
    ''' </summary>
    Private Sub ÀProposToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ÀProposToolStripMenuItem.Click
        teleservices_librairie.afficherPopUp("TransCAM V2.00" & vbCrLf & "Historique des remboursements" & "(" & Application.ProductVersion & ")", PopupErreurType.ARRET_EMERGENCE, "")
    End Sub

    ''' <summary>
    ''' Saves only in the Normal window state, so coordinates of a minimised or maximised window are
    ''' not stored. It writes to FISIHRI.ini under the TLSI folder, with the same column counts the
    ''' load loops use.
    ''' </summary>
    Private Sub EnregistrerLaPositionDeLaFenêtreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnregistrerLaPositionDeLaFenêtreToolStripMenuItem.Click
        If (Me.WindowState = FormWindowState.Normal) Then
            Dim i As Integer
            gereBaseSqlFISIModule.WritePrivateProfileString("HRSERVICE", "left", Me.Left.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            gereBaseSqlFISIModule.WritePrivateProfileString("HRSERVICE", "top", Me.Top.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            For i = 0 To 7
                gereBaseSqlFISIModule.WritePrivateProfileString("LISTVIEW1", "colwidth" & Format(i, "#0"), ListView1.Columns(i).Width.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            Next
            For i = 0 To 6
                gereBaseSqlFISIModule.WritePrivateProfileString("LISTVIEW2", "colwidth" & Format(i, "#0"), ListView2.Columns(i).Width.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            Next
            For i = 0 To 6
                gereBaseSqlFISIModule.WritePrivateProfileString("LISTVIEW3", "colwidth" & Format(i, "#0"), ListView3.Columns(i).Width.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            Next
            For i = 0 To 7
                gereBaseSqlFISIModule.WritePrivateProfileString("LISTVIEW4", "colwidth" & Format(i, "#0"), ListView4.Columns(i).Width.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            Next
            For i = 0 To 3
                gereBaseSqlFISIModule.WritePrivateProfileString("LISTVIEW5", "colwidth" & Format(i, "#0"), ListView5.Columns(i).Width.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            Next
            For i = 0 To 4
                gereBaseSqlFISIModule.WritePrivateProfileString("LISTVIEW6", "colwidth" & Format(i, "#0"), ListView6.Columns(i).Width.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            Next
            For i = 0 To 4
                gereBaseSqlFISIModule.WritePrivateProfileString("LISTVIEW7", "colwidth" & Format(i, "#0"), ListView7.Columns(i).Width.ToString, Application.StartupPath & "\TLSI\FISIHRI.ini")
            Next
        End If
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    ''' <summary>
    ''' Builds a fixed legal notice about how the displayed reimbursement data may be used and shows
    ''' it in the common popup.
    ''' </summary>
    Private Sub MentionsLégalesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MentionsLégalesToolStripMenuItem.Click
        Dim texte As String = ""
        texte = "Les données affichées proviennent des bases de remboursement de l'assurance maladie." & vbCrLf
        texte &= "Conformément au décret n°2006-143 du 9 février 2006 relatif aux"
        texte &= " modalités d'accès des médecins aux données relatives aux prestations servies"
        texte &= " aux bénéficiaires de l'assurance maladie et modifiant le code de la sécurité"
        texte &= " sociale, et conformément aux délibérations de la CNIL n°2007-194 du 10 juillet"
        texte &= " 2007 et n°2010-133 du 20 mai 2010, tout traitement supplémentaire de ces"
        texte &= " données est strictement interdit."
        teleservices_librairie.afficherPopUp(texte, PopupErreurType.ARRET_EMERGENCE, "")

    End Sub
End Class
