' Sends a doctor's declaration (a teledeclaration) to a remote SOAP service for the patient whose
' card data sits in ServiceCommon, then keeps a record of it in the local HistoriqueDMT table.
' AppelerDMT drives the whole run: an optional ApCV re-authentication, then checkTableHisto (which
' creates the table if needed and checks for an earlier request), then the request built by
' initTypeMT and sent through a DMTServiceClient. The response is written to DMTResponse.xml, and
' handle_DMT_response reads that file back into the module-level declarationMT and stores it
' through enregistreDeclarationMT. printAccuseReception then shows and prints the data held in
' declarationMT. Every failure goes through gereErreur, which can hand declarationMT, filled in as
' a CERFA, to the caller's callback.
Option Compare Text

Imports System.IO
Imports System.Net.NetworkInformation
Imports System.ServiceModel
Imports System.Xml
Imports Fisgen
Imports Teleservices.ServiceDMT

Public Module DMTiService
#Region "VARIABLES"
    Private commandlineargs As String()
    Private messagecompletude As String = ""
    Private noreq As Long = 0
    Private messageerreur As String = ""
    ''' <summary>
    ''' Holds the last error line written to FisiDMT.log by the fault and communication handlers in
    ''' AppelerDMT.
    ''' </summary>
    Private messagelog As String = ""
    Public datereference As String
    Public initOK As Boolean = False
    ''' <summary>
    ''' The dialog and the document are kept for the module's lifetime. PrintDocRecap is WithEvents
    ''' so that PrintDocument1_PrintPage can handle its PrintPage event.
    ''' </summary>
    Private PrintDialogrRecap As New PrintDialog
    Private WithEvents PrintDocRecap As New Printing.PrintDocument


    'VARIABLES GLOBALES POUR LA GESTION DU CERFA
    Public declarationMT As Structures_publiques_services.DeclarationMT

#End Region

#Region "TELEDECLARATION"
    ''' <summary>
    ''' Returns True when the declaration may go ahead. It creates HistoriqueDMT on first use, then
    ''' applies the result of checkDeclarationFaite: 1 asks the user to confirm, -1 blocks, and 0
    ''' lets the run continue. Any exception, whether from creating the table or from the checks, is
    ''' logged and returns False, so AppelerDMT sends nothing.
    ''' </summary>
    Public Function checkTableHisto() As Boolean
        Try
            ' The table is created only when it is missing, so an existing table keeps its rows
            ' and layout.
            If Not BaseUtil.checkExistTable(structures_publiques_generalesVB.teleservices_librairie.getSesam32, "HistoriqueDMT", g_SQL) Then
                Dim FLDDLSignature As DAO.Field = New DAO.Field

                Dim FLDnumdec As DAO.Field = New DAO.Field
                Dim FLDdate As DAO.Field = New DAO.Field
                Dim FLDidentif_emetteur As DAO.Field = New DAO.Field
                Dim FLDnir As DAO.Field = New DAO.Field
                Dim FLDdatenaiss As DAO.Field = New DAO.Field
                Dim FLDNomBenef As DAO.Field = New DAO.Field
                Dim FLDPrenomBenef As DAO.Field = New DAO.Field
                Dim index As DAO.Index
                Dim FLDTemp As DAO.Field = New DAO.Field

                Dim TDF As DAO.TableDef
                ' The TableDef is built in memory and only takes effect when it is appended to
                ' TableDefs below.
                TDF = structures_publiques_generalesVB.teleservices_librairie.getSesam32.CreateTableDef("HistoriqueDMT")


                FLDDLSignature = TDF.CreateField("IdDeclarationInterne", DAO.DataTypeEnum.dbLong)
                ' Adding dbAutoIncrField to the attributes makes the engine number each row, so
                ' enregistreDeclarationMT never sets this column.
                FLDDLSignature.Attributes = FLDDLSignature.Attributes + DAO.FieldAttributeEnum.dbAutoIncrField
                TDF.Fields.Append(FLDDLSignature)

                'NumDeclaration
                FLDnumdec = TDF.CreateField("NumDeclaration", DAO.DataTypeEnum.dbText, 30)
                FLDnumdec.AllowZeroLength = False
                TDF.Fields.Append(FLDnumdec)

                'Date
                FLDdate = TDF.CreateField("Date", DAO.DataTypeEnum.dbDate)
                TDF.Fields.Append(FLDdate)

                'NIR
                FLDnir = TDF.CreateField("NIR", DAO.DataTypeEnum.dbText, 13)
                TDF.Fields.Append(FLDnir)

                'DateNaissance
                FLDdatenaiss = TDF.CreateField("DateNaissance", DAO.DataTypeEnum.dbDate)
                TDF.Fields.Append(FLDdatenaiss)

                'Nom_Beneficiaire
                FLDNomBenef = TDF.CreateField("NomBeneficiaire", DAO.DataTypeEnum.dbText, 50)
                TDF.Fields.Append(FLDNomBenef)

                'prenom_beneficiaire
                FLDPrenomBenef = TDF.CreateField("PrenomBeneficiaire", DAO.DataTypeEnum.dbText, 50)
                TDF.Fields.Append(FLDPrenomBenef)

                'code_organisme_declaration
                FLDTemp = TDF.CreateField("CodeOrganismeDeclaration", DAO.DataTypeEnum.dbText, 20)
                TDF.Fields.Append(FLDTemp)

                'nom_organisme_declaration
                FLDTemp = TDF.CreateField("NomOrganismeDeclaration", DAO.DataTypeEnum.dbText, 50)
                TDF.Fields.Append(FLDTemp)

                'grand_regime
                FLDTemp = TDF.CreateField("GrandRegime", DAO.DataTypeEnum.dbText, 9)
                TDF.Fields.Append(FLDTemp)

                'TELEDECLARATION
                FLDTemp = TDF.CreateField("Teledeclaration", DAO.DataTypeEnum.dbBoolean)
                TDF.Fields.Append(FLDTemp)

                ' The table must be appended before the index is built, which is why the index is
                ' created on the TableDef read back from the database.
                structures_publiques_generalesVB.teleservices_librairie.getSesam32().TableDefs.Append(TDF)

                'creation des index 
                TDF = structures_publiques_generalesVB.teleservices_librairie.getSesam32().TableDefs("HistoriqueDMT")
                ' Makes IdDeclarationInterne the primary key.
                index = TDF.CreateIndex("IdDeclarationInterne")
                index.Primary = True
                index.Fields = "IdDeclarationInterne"
                TDF.Indexes.Append(index)

                Application.DoEvents()

            End If
            ' checkDeclarationFaite runs a query each time it is called, so when the first result
            ' is not 1 the ElseIf runs the query a second time.
            If DMTiService.checkDeclarationFaite = 1 Then
                If MsgBox("Vous avez déjà effectué une demande pour ce patient, êtes-vous sûr de vouloir pousuivre ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information) = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            ElseIf DMTiService.checkDeclarationFaite = -1 Then
                Call structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Vous avez déjà effectué une demande pour ce patient via un CERFA, impossible d'effectuer la télédéclaration.", PopupErreurType.PopupI)
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' The message names a missing table, but the same line is logged for any exception
            ' raised in this block, including errors from the duplicate check or the popups.
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiDMT.log", "ERR : TABLE HistoriqueDMT Inexistante ou erreur de lecture de la base sesam32", True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Looks up earlier requests for the current patient by NIR and first name. It returns 1 when
    ''' the first matching row was sent as a teledeclaration, -1 when it was a CERFA, and 0 when
    ''' there is no match or the query fails.
    ''' </summary>
    Private Function checkDeclarationFaite() As Integer
        Dim nir As String = ServiceCommon.NIR_Beneficiaire
        Dim sql As String
        Dim dynarst As DAO.Recordset = Nothing
        ' Uses the same NIR choice as handle_DMT_response, beneficiary first and the insured
        ' person as fallback, so that rows stored there are found here.
        If nir = "" Then
            nir = ServiceCommon.NIR_Assure
        End If
        Try
            ' Single quotes are doubled so that names such as O'Brien do not break the SQL string.
            sql = "select * from HistoriqueDMT where NIR='" & Replace(Trim(nir), "'", "''") & "' AND PrenomBeneficiaire='" & Replace(Trim(ServiceCommon.prenom_beneficiaire), "'", "''") & "'"
            dynarst = structures_publiques_generalesVB.teleservices_librairie.getSesam32().OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset, structures_publiques_generalesVB.dbOptions)
            ' Only the first row returned is inspected, so with several matches its flag alone
            ' decides the result.
            If Not dynarst.EOF And Not dynarst.BOF Then
                If dynarst.Fields("Teledeclaration").Value = True Then
                    Return 1
                Else 'Il a déjà fait une demande pour ce patient par CERFA
                    Return -1
                End If
            Else
                Return 0
            End If

        Catch ex As Exception
            ' Any database error counts as "no earlier request", so it never blocks a new
            ' declaration.
            Return 0
        Finally
            ' Runs on every return path, including the early Returns inside the Try.
            If dynarst IsNot Nothing Then dynarst.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs one complete declaration. The methode callback is passed on to gereErreur, which may
    ''' call it with a CERFA declaration, and avecAPCV chooses whether the ApCV context is checked
    ''' and used for authentication.
    ''' </summary>
    Public Sub AppelerDMT(nom_med As String, prenom_med As String, methode As Structures_publiques_services.DMTPrintCallBack, avecAPCV As Boolean)

        ' Declining re-authentication does not stop the run; it goes on with the expired or
        ' missing context.
        If avecAPCV Then
            Dim doitAuth As Boolean = False
            ' No context, or a zero or negative difference in seconds, means the ApCV context has
            ' expired. If the user declines to authenticate again, the call goes on with the
            ' context as it is.
            If ApcvService.lastContextAPCV Is Nothing OrElse DateDiff(DateInterval.Second, Date.UtcNow, ApcvService.lastContextAPCV.DateFinValidite) <= 0 Then
                If MsgBox("Données de l'ApCV périmées, voulez vous recommencer l'authentification ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    doitAuth = True
                End If
            End If

            ' After a successful authentication the method calls itself with the same arguments
            ' and returns. The new call checks the context again, so the user is asked again if it
            ' is still not valid.
            If doitAuth Then
                Dim frm As New FrmAuthentificationAppliCarteVitale
                frm.ShowDialog()

                If frm.succes = False Then Return
                'fin authentification
                accesAPCV.appelAUTH_APCV(accesAPCV._tokenVitale, Nothing, Nothing, True, False)
                ' Without the Return that follows, the rest of this outer call would send a second
                ' declaration.
                AppelerDMT(nom_med, prenom_med, methode, avecAPCV)
                Return
            End If

        End If

        ' When no card is present, appelservice stays a new empty structure, and the run is then
        ' stopped by the check inside the Try below.
        Dim appelservice As New Structures_publiques_services.AppelTeleserviceStructure
        Dim retour As String

        If structures_publiques_cartevitale.vitale_presente Then
            ServiceCommon.compteur = structures_publiques_cartevitale.CVcompteur
            appelservice = ServiceCommon.InitialiserStructureTeleservice(structures_publiques_cartevitale.benec, True)
        End If
        ServiceCommon.InitialiserServiceDeStructure(appelservice)

        ' A fresh declaration on each call keeps the parsed fields, the printout and the CERFA
        ' callback from showing data left over from an earlier run.
        DMTiService.declarationMT = New Structures_publiques_services.DeclarationMT

        ' The history check and its prompts run before the card check, so the user can answer the
        ' duplicate question and still get the missing-card error.
        If checkTableHisto() Then

            Dim client As DMTServiceClient = Nothing
            Try
                ' client is still Nothing here, and fermerClient in the Finally ignores that case.
                If Not structures_publiques_cartevitale.vitale_presente Then
                    Call gereErreur(methode, "Carte vitale absente, télédéclaration impossible. ")
                    Exit Sub
                End If
                Call OutilsCommunication.Log("Debut service DMT")

                ' Ensures the response folder exists under the application folder before the run
                ' goes on.
                Dim cheminxml As String = My.Application.Info.DirectoryPath & "\TLSI\Reponses_IMT\"
                If Not Directory.Exists(cheminxml) Then Directory.CreateDirectory(cheminxml)
                Dim date_entree As Date = ServiceCommon.GetDateText_YYYY_MM_DD_From_DD_MM_YYYY(DateTime.Now)
                Dim att As String = Format(DateAndTime.Year(date_entree), "0000") & Format(DateAndTime.Month(date_entree), "00") & Format(date_entree.Day, "00")

                ' The binding and the endpoint both come from the same AdresseLPS value.
                client = New DMTServiceClient(LiaisonTeleservice(AdresseLPS()), New EndpointAddress(AdresseLPS()))
                Dim soapHeaderSecurityTele As New SecurityHeaderType
                Dim identremplace As String = ServiceCommon.numserie.ToString.TrimStart("0"c).PadLeft(12, "0")
                ' The security identifier is the billing identifier followed by its key. In
                ' replacement mode (moderemplacement = 1) the substitute's identifier and key are
                ' used instead.
                Dim idsecurityUser As String = ServiceCommon.identifiant_Type & ServiceCommon.cle_Identifiant_Type
                Dim contexte As ContexteLPS

                If structures_publiques_cps.moderemplacement = 1 Then
                    idsecurityUser = structures_publiques_cps.identremplace & structures_publiques_cps.cleidentremplace
                End If

                ' Any dialog result other than OK cancels the whole run, and Using disposes the
                ' form on both paths.
                Using dmtMed As New DMTinterface(nom_med, prenom_med)
                    If dmtMed.ShowDialog() <> DialogResult.OK Then 'on abandonne la tlt
                        Exit Sub
                    End If
                End Using

                retour = ""

                ' Without ApCV, the identifier of any stored ApCV context is blanked before the
                ' common initialization runs.
                If avecAPCV = False Then
                    If ApcvService.lastContextAPCV IsNot Nothing Then
                        ApcvService.lastContextAPCV.Identifiant = ""
                        retour = ""
                    Else
                        retour = ""
                    End If

                End If
                ' When initialization fails, the run only logs and leaves; the Finally block still
                ' closes the client.
                If ServiceCommon.common_service_initialization(Not avecAPCV, idsecurityUser, ServiceCommon.Code_specialite, ServiceCommon.type_Id_National & ServiceCommon.id_National, ServiceCommon.numserie.PadLeft(12, "0"), ServiceCommon.compteur, G_resCPS, G_resVitale, client.Endpoint, "", retour) = False Then
                    Call OutilsCommunication.Log("Fin service DMT-INIT NOK")
                    Exit Sub
                Else
                    If nomApplication = "TELTAREX" Then
                        Dim majeur As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")
                        ' The same test or production rule (encoursagrement = 1 or a test CPS
                        ' card) also decides the card nature in initTypeMT, so the context and the
                        ' request body agree. Each branch passes its own fixed identifier and
                        ' version values.
                        If structures_publiques_generales.encoursagrement = 1 Or structures_publiques_cps.carte_de_test Then 'lA Carte CPS N'est pas une carte de production
                            contexte = ServiceCommon.CreateContexteLPS(ServiceCommon.type_Id_National & ServiceCommon.id_National, "TELTAREX", "<LPS_ID_TELTAREX_TEST>", "9.02", majeur) 'DMT
                        Else
                            contexte = ServiceCommon.CreateContexteLPS(ServiceCommon.type_Id_National & ServiceCommon.id_National, "TELTAREX", "<LPS_ID_TELTAREX_PROD>", "9.04", majeur) 'DMT
                        End If

                    Else
                        If structures_publiques_generales.encoursagrement = 1 Or structures_publiques_cps.carte_de_test Then 'lA Carte CPS N'est pas une carte de production
                            contexte = ServiceCommon.CreateContexteLPS(ServiceCommon.type_Id_National & ServiceCommon.id_National, "TRANSCAM", "<LPS_ID_TRANSCAM_TEST>", "2.07", ServiceCommon.versiontc) 'DMT
                        Else
                            contexte = ServiceCommon.CreateContexteLPS(ServiceCommon.type_Id_National & ServiceCommon.id_National, "TRANSCAM", "<LPS_ID_TRANSCAM_PROD>", "2.15", ServiceCommon.versiontc) 'DMT
                        End If
                    End If

                    Try
                        ' Creating the BAM context, building the request, sending it and parsing
                        ' the response all sit in this Try. Only a FaultException is caught here;
                        ' any other exception goes to the outer handlers.
                        Dim bam As ContexteBAM = ServiceCommon.Create_Bam(ServiceCommon.type_Id_National & ServiceCommon.id_National, True)

                        Dim tmt As type_teledeclarerMT = initTypeMT(nom_med, prenom_med)

                        ' The request body is serialized to testDMT.xml before it is sent.
                        ServiceCommon.SerializeToFile(Application.StartupPath & "/TLSI/testDMT.xml", tmt, "https://qualiflps.services-ps.ameli.fr/lps")
                        Dim monobjetmt As type_teledeclarerMTResponse = client.TeledeclarerMT(contexte, bam, soapHeaderSecurityTele, ServiceCommon.CreateMessageID, tmt)

                        ' handle_DMT_response(Nothing) parses this file, not the response object.
                        ServiceCommon.SerializeToFile(Application.StartupPath & "/TLSI/DMTResponse.xml", monobjetmt, "https://qualiflps.services-ps.ameli.fr/lps")

                        ' The response is parsed from the file written just above. Parse or
                        ' storage errors inside handle_DMT_response are not caught here and reach
                        ' the generic outer handler, while a False return produces this storage
                        ' error message.
                        If Not handle_DMT_response(Nothing) Then
                            Call gereErreur(methode, "Une erreur est survenue lors de l'enregistrement de la déclaration ")
                        Else
                            printAccuseReception()
                        End If
                        Call OutilsCommunication.Log("Fin service DMT-OK")
                        Exit Sub

                    Catch faultEx As FaultException
                        Dim coderreur As String = ""
                        Dim message As String

                        ' GetMessageFault fills coderreur by reference, and gereErreur uses that
                        ' code to decide whether to offer a CERFA.
                        message = ServiceCommon.GetMessageFault(faultEx, coderreur)
                        messagelog = DateAndTime.Now.ToLongDateString & ": message id = " & contexte.Id & ": cps = " & ServiceCommon.id_National & ": lpsInst = " & contexte.LPS.Instance & " : erreur = " & message

                        My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiDMT.log", messagelog, True)
                        Call gereErreur(methode, message, coderreur)
                        Exit Sub
                    End Try
                End If
            Catch tc As CommunicationObjectAbortedException
            Catch CommEx As CommunicationException
                ' The catch order matters: CommunicationObjectAbortedException derives from
                ' CommunicationException, so it must come first. That catch is empty, so an
                ' aborted channel ends the run with no popup and no log.
                Dim message = CommEx.Message

                ' Pings an outside host with a 500 ms timeout. A failed ping, or an exception from
                ' the ping itself, replaces the WCF message with a message telling the user to
                ' check the Internet connection.
                Dim ping As New Ping
                Try
                    Dim res As System.Net.NetworkInformation.PingReply
                    res = ping.Send("google.fr", 500)
                    If res.Status <> IPStatus.Success Then
                        message = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                    End If
                Catch ex As Exception
                    message = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End Try

                messagelog = DateAndTime.Now.ToLongDateString & ": cps = " & ServiceCommon.id_National & " : erreur = " & message

                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiDMT.log", messagelog, True)
                Call gereErreur(methode, message)
                Exit Sub
            Catch Asserex As TLSi_AssertionLibrary.AssertionException
                ' Assertion failures are logged as semicolon-separated fields (timestamp, REQUETE,
                ' ERR, message and practitioner), and the popup shows the full exception text.
                Dim errmessageerreur As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & Asserex.Message & "PRATICIEN:" & ServiceCommon.id_National & ";" & vbCrLf

                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiDMT.log", errmessageerreur, True)
                Call gereErreur(methode, Asserex.ToString)
                Exit Sub
            Catch Exc As Exception
                ' Any other error, including a missing REPMTRAIT element or an XML load failure in
                ' handle_DMT_response, is logged with its message but shown to the user only as a
                ' generic sending error.
                Dim errmessageerreur As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & Exc.Message & vbCrLf

                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiDMT.log", errmessageerreur, True)
                Call gereErreur(methode, "Une erreur est servenue lors de l'envoi de la déclaration")

                Exit Sub
            Finally
                ' Runs on every exit from the Try, including the early Exit Sub for a missing
                ' card, a cancelled dialog or a failed initialization.
                fermerClient(client)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closes the WCF client and does nothing when it was never created.
    ''' </summary>
    Private Sub fermerClient(client As DMTServiceClient)
        If client Is Nothing Then Exit Sub
        Try
            ' Calling Close on a faulted channel throws, so that state is aborted instead. A Close
            ' that fails is also turned into an Abort, so the channel is always released.
            If client.State = CommunicationState.Faulted Then
                client.Abort()
            Else
                client.Close()
            End If
        Catch ex As Exception
            client.Abort()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the request body from the card data in ServiceCommon and from the doctor's names
    ''' entered by the user: the beneficiary's identity and date of birth, an optional certified
    ''' NIR, the insured person's contract and organism, and the CPS holder's billing identifier.
    ''' </summary>
    Private Function initTypeMT(nom_med As String, prenom_med As String) As type_teledeclarerMT
        Dim tmt As New type_teledeclarerMT

        tmt.donneesVitale = New type_donnees_vitale

        'SUPPORTS
        tmt.donneesVitale.carte = New type_support_carte

        'Serveur de test de DMT
        If structures_publiques_generales.encoursagrement = 1 Or structures_publiques_cps.carte_de_test Then
            ' T marks a test card for test or accreditation runs, and R is used in every other
            ' case.
            tmt.donneesVitale.carte.nature = type_nature.T
        Else
            tmt.donneesVitale.carte.nature = type_nature.R
        End If

        '''''''' INITIALISATION DES STRUCTURES '''''''''
        tmt.donneesVitale.beneficiaire = New type_beneficiaire
        tmt.donneesVitale.beneficiaire.identite = New type_identite
        tmt.donneesVitale.beneficiaire.identite.dateNaissance = New type_naissance

        'donnees select socle
        tmt.donneesVitale.beneficiaire.identite.dateNaissance.rang = ServiceCommon.rang
        ' getDateDMT keeps only the first eight characters of Date_Naissance.
        tmt.donneesVitale.beneficiaire.identite.dateNaissance.Value = getDateDMT(ServiceCommon.Date_Naissance) '--> 01-01-1958
        ' A certified NIR is sent only when the beneficiary's NIR is filled in and either differs
        ' from the insured person's NIR or comes with a certification date.
        If ServiceCommon.NIR_Beneficiaire.Length > 0 And ServiceCommon.NIR_Beneficiaire <> "" Then ' On renseigne les porteurs qui sont des ayant-droits avec 0 s/ le NIR du porteur s'il y en a un de renseigné sinon 0 sur le NIR assuré 13 caractères

            If ServiceCommon.NIR_Assure <> ServiceCommon.NIR_Beneficiaire Or (fonctionsCommunes.videsinothing(ServiceCommon.date_Certification_NIR).Length > 0) Then
                tmt.donneesVitale.beneficiaire.identite.NIRcertifie = New type_NIRcertifie
                tmt.donneesVitale.beneficiaire.identite.NIRcertifie.Value = ServiceCommon.NIR_Beneficiaire
                tmt.donneesVitale.beneficiaire.identite.NIRcertifie.cle = ServiceCommon.Cle_NIR_Beneficiaire
                ' The stored date is read as YYYYMMDD and rearranged by Mid into DD/MM/YYYY. With
                ' fewer than eight characters no date is sent, and dateCertificationSpecified
                ' stays unset.
                If ServiceCommon.date_Certification_NIR.Length >= 8 Then
                    tmt.donneesVitale.beneficiaire.identite.NIRcertifie.dateCertification = Mid(ServiceCommon.date_Certification_NIR, 7, 2) & "/" & Mid(ServiceCommon.date_Certification_NIR, 5, 2) & "/" & Mid(ServiceCommon.date_Certification_NIR, 1, 4)
                    tmt.donneesVitale.beneficiaire.identite.NIRcertifie.dateCertificationSpecified = True
                End If

            End If

        End If

        tmt.donneesVitale.beneficiaire.identite.nomDetaille = New type_nomDetaille
        ' When the birth surname is empty, the usual name is sent as the family name.
        tmt.donneesVitale.beneficiaire.identite.nomDetaille.nomFamille = IIf(ServiceCommon.nom_patronymique.Length = 0, ServiceCommon.nom_usuel, ServiceCommon.nom_patronymique)
        tmt.donneesVitale.beneficiaire.identite.nomDetaille.nomUsuel = ServiceCommon.nom_usuel
        tmt.donneesVitale.beneficiaire.identite.nomDetaille.prenom = ServiceCommon.prenom_beneficiaire
        tmt.donneesVitale.beneficiaire.identite.nomDetaille.nomUsage = Nothing
        tmt.donneesVitale.beneficiaire.identite.nomDetaille.civilite = long_civilite.Item1 'temporairement pour le test donc homme en dur pour le moment

        ' porteur is "1" only when benec equals 1, and "0" otherwise.
        If 1 = structures_publiques_cartevitale.benec Then
            tmt.donneesVitale.beneficiaire.porteur = "1"
        Else
            tmt.donneesVitale.beneficiaire.porteur = "0"
        End If
        ' The AMO contract always uses the insured person's NIR and key, even when the beneficiary
        ' is someone else.
        tmt.donneesVitale.contratAMO = New type_contratAMO
        tmt.donneesVitale.contratAMO.matriculeAssure = New type_NIR_cle_required
        tmt.donneesVitale.contratAMO.matriculeAssure.Value = ServiceCommon.NIR_Assure
        tmt.donneesVitale.contratAMO.matriculeAssure.cle = ServiceCommon.Cle_NIR_Assure

        tmt.donneesVitale.contratAMO.organismeAMO = New type_organisme
        tmt.donneesVitale.contratAMO.organismeAMO.codeCaisse = ServiceCommon.Code_Caisse
        tmt.donneesVitale.contratAMO.organismeAMO.codeCentre = ServiceCommon.Code_Centre
        tmt.donneesVitale.contratAMO.organismeAMO.codeRegime = ServiceCommon.Code_Regime

        'DONNEES CPS
        tmt.donneesCPS = New type_donnees_CPS
        ' The doctor's names come from AppelerDMT's parameters and not from ServiceCommon.
        tmt.donneesCPS.porteur = New type_porteur
        tmt.donneesCPS.porteur.nomPatronymique = nom_med
        tmt.donneesCPS.porteur.prenomUsuel = prenom_med
        tmt.donneesCPS.porteur.situationExercice = New type_situationExercice
        tmt.donneesCPS.porteur.situationExercice.situationFacturation = New type_situationFacturation
        tmt.donneesCPS.porteur.situationExercice.situationFacturation.identifiantFacturation = New type_identifiantType
        tmt.donneesCPS.porteur.situationExercice.situationFacturation.identifiantFacturation.Value = ServiceCommon.identifiant_Type
        tmt.donneesCPS.porteur.situationExercice.situationFacturation.identifiantFacturation.cle = ServiceCommon.cle_Identifiant_Type

        Return tmt
    End Function

    ''' <summary>
    ''' Turns a date string starting with YYYYMMDD into YYYY-MM-DD. The second Insert uses index 7
    ''' because the first dash has already shifted the text. A string shorter than eight characters
    ''' makes Substring throw.
    ''' </summary>
    Private Function getDateDMT(ByVal dateNaissance) As String
        'on passe en chaine 
        Return dateNaissance.Substring(0, 8).insert(4, "-").insert(7, "-")
    End Function

    ''' <summary>
    ''' Reads the saved response file and copies the declaration number, the organism fields and the
    ''' timestamp into declarationMT. It then adds the patient identity from ServiceCommon and
    ''' stores the record. The result is that of enregistreDeclarationMT, while XML or structure
    ''' errors are thrown to the caller.
    ''' </summary>
    Public Function handle_DMT_response(Optional ByVal path_reponse As String = Nothing) As Boolean
        Dim xml_doc As New XmlDocument()
        ' With no path given, the file that AppelerDMT has just written is loaded.
        If (path_reponse <> Nothing) Then
            xml_doc.Load(path_reponse)
        Else
            xml_doc.Load(Application.StartupPath & "/TLSI/DMTResponse.xml")
        End If

        ' Takes the first REPMTRAIT element anywhere under the root. If there is none, the indexer
        ' returns Nothing and the loop below throws.
        Dim repmrait As XmlNode = xml_doc.DocumentElement.GetElementsByTagName("REPMTRAIT")(0)
        Dim node As XmlNode
        Dim porteurnode As XmlNode
        Dim organisme As XmlNode

        ' Tags are matched on their upper-cased local name, so namespace prefixes and letter case
        ' do not matter, and unknown children are skipped.
        For Each node In repmrait.ChildNodes
            Select Case node.LocalName.ToUpper
                ' The expected layout is DECLARATION containing NUMERO and an ORGANISME block,
                ' which itself holds GRANDREGIME, ORGANISME and NOM.
                Case "DECLARATION"
                    For Each porteurnode In node.ChildNodes
                        Select Case porteurnode.LocalName.ToUpper
                            Case "ORGANISME"
                                For Each organisme In porteurnode.ChildNodes
                                    Select Case organisme.LocalName.ToUpper
                                        Case "GRANDREGIME"
                                            declarationMT.grandRegime = organisme.InnerText
                                        ' This inner ORGANISME is the organism code, not the outer
                                        ' container of the same name.
                                        Case "ORGANISME"
                                            declarationMT.codeOrganisme = organisme.InnerText
                                        Case "NOM"
                                            declarationMT.nomOrganisme = organisme.InnerText
                                    End Select
                                Next
                            Case "NUMERO"
                                declarationMT.numDeclaration = porteurnode.InnerText
                        End Select
                    Next
                Case "TEMPS"
                    ' The response time is converted to local time before it is stored and printed.
                    declarationMT.temps = XmlConvert.ToDateTime(node.InnerText, XmlDateTimeSerializationMode.Local)
            End Select
        Next
        ' The identity is taken from the current card data and not from the response.
        declarationMT.nom = ServiceCommon.nom_usuel
        declarationMT.prenom = ServiceCommon.prenom_beneficiaire
        ' The NIR stored here follows the same rule as checkDeclarationFaite, so a later lookup
        ' for this patient finds this row.
        If ServiceCommon.NIR_Beneficiaire <> "" Then
            declarationMT.NIR = ServiceCommon.NIR_Beneficiaire
        Else
            declarationMT.NIR = ServiceCommon.NIR_Assure
        End If

        declarationMT.dateNaissance = ServiceCommon.GetDateText_YYYY_MM_DD_FromXMLDate(ServiceCommon.Date_Naissance)
        declarationMT.typeDeclaration = Structures_publiques_services.DeclarationType.TELESERVICE

        ' declarationMT is already filled in at this point, so even when storage fails, gereErreur
        ' passes these parsed values on to the CERFA callback.
        Return enregistreDeclarationMT(declarationMT)

    End Function

    ''' <summary>
    ''' Appends one row to HistoriqueDMT and returns False on any error. It is Public and reads the
    ''' type from its parameter, so it serves both the teledeclaration path and a CERFA path.
    ''' </summary>
    Public Function enregistreDeclarationMT(declarationMT As Structures_publiques_services.DeclarationMT) As Boolean
        Dim dynarst_historique As DAO.Recordset = Nothing
        'INSERTION DANS LA TABLE HISTORIQUE CERFA / TELEDECLARATION
        Dim sql As String = "select * from HistoriqueDMT"
        Try
            ' Opens a dynaset over the whole table only so that AddNew can insert a row. The key
            ' column is filled automatically.
            dynarst_historique = structures_publiques_generalesVB.teleservices_librairie.getSesam32().OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset, structures_publiques_generalesVB.dbOptions)
            dynarst_historique.AddNew()
            dynarst_historique.Fields("NumDeclaration").Value = declarationMT.numDeclaration
            dynarst_historique.Fields("Date").Value = declarationMT.temps
            dynarst_historique.Fields("NIR").Value = declarationMT.NIR
            dynarst_historique.Fields("PrenomBeneficiaire").Value = declarationMT.prenom
            dynarst_historique.Fields("NomBeneficiaire").Value = declarationMT.nom
            dynarst_historique.Fields("DateNaissance").Value = declarationMT.dateNaissance
            dynarst_historique.Fields("CodeOrganismeDeclaration").Value = declarationMT.codeOrganisme
            dynarst_historique.Fields("NomOrganismeDeclaration").Value = declarationMT.nomOrganisme
            dynarst_historique.Fields("GrandRegime").Value = declarationMT.grandRegime
            ' Only the CERFA type is stored with the flag set to False. checkDeclarationFaite
            ' later reads this flag to tell the two kinds of request apart.
            If declarationMT.typeDeclaration = Structures_publiques_services.DeclarationType.CERFA Then
                dynarst_historique.Fields("Teledeclaration").Value = False
            Else
                dynarst_historique.Fields("Teledeclaration").Value = True
            End If
            dynarst_historique.Update()
            dynarst_historique.Close()

        Catch ex As Exception
            ' On error the recordset is closed without Update, so no partial row is written.
            If Not dynarst_historique Is Nothing Then
                dynarst_historique.Close()
            End If
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Always shows the message in an error popup. A CERFA is offered only when a callback is given
    ''' and the error code is not dmt_ps_115. The default code "err" lets every non-fault error
    ''' offer one.
    ''' </summary>
    Public Sub gereErreur(methode As Structures_publiques_services.DMTPrintCallBack, message As String, Optional errorCode As String = "err")
        Call structures_publiques_generalesVB.teleservices_librairie.afficherPopUp(message, PopupErreurType.PopupErreur)
        If methode IsNot Nothing Then 'erreur traitée precedemment (ne pas relancer la demande sur un CERFA)
            If errorCode = "dmt_ps_115" Then Exit Sub ' le servicec est down
            ' On Yes, declarationMT is set up as a CERFA first, so the callback receives the
            ' patient identity with the CERFA type.
            If MsgBox("La télédéclaration ayant échouée souhaitez-vous générer une déclaration CERFA ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                initDeclarationCERFA()
                methode(declarationMT)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the identity and the type in declarationMT and clears the timestamp, keeping any
    ''' organism fields already parsed. Errors are swallowed, so the callback is still called with
    ''' whatever was set before the failure.
    ''' </summary>
    Private Sub initDeclarationCERFA()
        Try
            declarationMT.nom = ServiceCommon.nom_usuel
            declarationMT.prenom = ServiceCommon.prenom_beneficiaire
            declarationMT.dateNaissance = ServiceCommon.GetDateText_YYYY_MM_DD_FromXMLDate(ServiceCommon.Date_Naissance)
            declarationMT.typeDeclaration = Structures_publiques_services.DeclarationType.CERFA
            ' Assigning Nothing to the timestamp leaves it at its default value, because no
            ' teledeclaration time applies to a CERFA.
            declarationMT.temps = Nothing

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the summary parsed into declarationMT and, if the user agrees, prints it to the
    ''' printer chosen in the dialog. Printing errors are shown in a popup and logged, not thrown.
    ''' </summary>
    Private Sub printAccuseReception()

        ' Only the date part of the local timestamp is shown.
        If MsgBox("Télédéclaration envoyée avec succès : " & vbCrLf _
          & "Date : " & declarationMT.temps.ToShortDateString & vbCrLf _
          & "Numéro : " & declarationMT.numDeclaration & vbCrLf _
          & "Organisme : " & declarationMT.nomOrganisme & vbCrLf _
          & "CodeOrganisme : " & declarationMT.codeOrganisme & vbCrLf & vbCrLf _
 & "Souhaitez-vous imprimer ce récapitulatif ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            Try
                ' Print raises PrintPage on PrintDocRecap, which draws the page using the settings
                ' copied from the dialog.
                If PrintDialogrRecap.ShowDialog() = DialogResult.OK Then
                    PrintDocRecap.PrinterSettings = PrintDialogrRecap.PrinterSettings
                    PrintDocRecap.Print()
                End If

            Catch ex As Exception
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Une erreur est survenue lors de l'impression", PopupErreurType.PopupErreur)
                My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiDMT.log", ex.Message, True)

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Draws the single-page acknowledgment from declarationMT. HasMorePages is never set, so
    ''' printing stops after this page. Positions are absolute page coordinates: the image at 10,10,
    ''' the patient at 350,60, the title at 150,140 and the details from 150,180.
    ''' </summary>
    Public Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs) Handles PrintDocRecap.PrintPage
        ' The patient's name is upper-cased, while the first name is printed as stored.
        e.Graphics.DrawImage(My.Resources.DMTi_libelle_01, New PointF(10.0F, 10.0F))

        e.Graphics.DrawString("Patient : " & declarationMT.nom.ToUpper & " " & declarationMT.prenom, New Font("Arial", 14, FontStyle.Bold), System.Drawing.Brushes.Black, 350, 60)




        e.Graphics.DrawString("Accusé de réception de la télédéclaration réussie : ", New Font("Arial", 14, FontStyle.Underline), System.Drawing.Brushes.Black, 150, 140)
        e.Graphics.DrawString("Date  : " & declarationMT.temps.ToShortDateString + vbCrLf + "Numéro  : " _
                              & declarationMT.numDeclaration + vbCrLf + "Organisme  : " + declarationMT.nomOrganisme + vbCrLf + "CodeOrganisme  : " _
                              & declarationMT.codeOrganisme,
                              New Font("Arial", 14, FontStyle.Regular), System.Drawing.Brushes.Black, 150, 180)

    End Sub
#End Region

End Module
