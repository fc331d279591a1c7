' Looks up the practitioner recorded for a beneficiary through the LireMT web service, with a
' per-day disk cache in front of it. interrogerMedecin builds the request from shared patient and
' card globals, reuses a stored response from today when it can, and otherwise calls the service
' and writes the reply both to IMTResponse.xml and to the cache. handle_IMT_response parses
' whichever file applies into medecinIMT and sets the status globals. Failures go through
' gereErreur, which marks the status as an error. Both routes end in lanceCallBack, which may
' block on initOK and marshal the callback onto frmSync. Option Compare Text makes every = and
' Select Case string test in this file case-insensitive, so "teltarex" also matches "TELTAREX".
Option Compare Text

Imports System.IO
Imports System.ServiceModel
Imports System.Threading
Imports System.Xml
Imports Teleservices.ServicePublic.DMTService

Public Module IMTservice
    ''' <summary>
    ''' When True, the cache lookup in interrogerMedecin is skipped and the service is called even
    ''' if a stored response from today exists.
    ''' </summary>
    Public forcerAppelDuService As Boolean = False
    ''' <summary>
    ''' Form on whose thread lanceCallBack runs the callback through Invoke. Once set by
    ''' interrogerMedecin it stays set for later calls that pass no form.
    ''' </summary>
    Public frmSync As System.Windows.Forms.Form
    ''' <summary>
    ''' Result of the last lookup. handle_IMT_response replaces it with a new MTstructure. The error
    ''' paths write only message and temps into whatever instance is already there.
    ''' </summary>
    Public medecinIMT As MTstructure
    Public useVitale As Boolean
    ''' <summary>
    ''' When True, the fault and communication-error paths overwrite IMTResponse.xml with an
    ''' &lt;errors&gt; document holding the code and message.
    ''' </summary>
    Public directCall As Boolean
    Public nom_Usuel, nom_Famille, prenom_Beneficiaire As String
    Public nom_Patronymique, prenom_Usuel, type_Carte As String
    Private commandlineargs() As String

    Private messagecompletude As String = ""
    Private noreq As Long = 0
    Private messageerreur As String = ""
    Private messagelog As String = ""
    Public datereference As String
    Private loadingform As Boolean = True
    ''' <summary>
    ''' lanceCallBack waits for this flag before running a callback, except under TELTAREX.
    ''' </summary>
    Public initOK As Boolean = False
    Public Event adr_exit()

    Public Function imt_active() As Boolean
        ' The INI default of 1 means automatic calling is enabled when the key is absent; any
        ' other stored value disables it.
        If GetPrivateProfileInt("general", "appelAuto_IMT", 1, structures_publiques_generales.tcecini) = 1 Then
            imt_active = True
        Else
            imt_active = False
        End If
    End Function

    ''' <summary>
    ''' Builds the request only from module-level patient globals (birth date, rang, NIRs, fund
    ''' codes), so these must be filled before the call. Temps is stamped with the current UTC time,
    ''' and TempsSpecified is set so the value is emitted.
    ''' </summary>
    Public Function Create_interrogeIMT() As SI_REQMT_SI_REQMT
        Create_interrogeIMT = New SI_REQMT_SI_REQMT()
        Create_interrogeIMT.Temps = Date.UtcNow()
        Create_interrogeIMT.TempsSpecified = True
        Create_interrogeIMT.BENEFICIAIRE = New Beneficiaire_SI_REQMT
        Create_interrogeIMT.BENEFICIAIRE.DateNai = GetDateText_YYYY_MM_DD_FromXMLDate(Date_Naissance)
        Create_interrogeIMT.BENEFICIAIRE.RangNai = rang

        ' The beneficiary's own NIR is sent only when it is non-empty, whereas the insured
        ' person's NirOD is always sent, even if empty.
        If NIR_Beneficiaire.Length > 0 Then
            Create_interrogeIMT.BENEFICIAIRE.Nir = New Matricule_SI_REQMT
            Create_interrogeIMT.BENEFICIAIRE.Nir.Num = NIR_Beneficiaire
            Create_interrogeIMT.BENEFICIAIRE.Nir.Cle = Cle_NIR_Beneficiaire
        End If
        Create_interrogeIMT.BENEFICIAIRE.NirOD = New Matricule_SI_REQMT
        Create_interrogeIMT.BENEFICIAIRE.NirOD.Num = NIR_Assure
        Create_interrogeIMT.BENEFICIAIRE.NirOD.Cle = Cle_NIR_Assure

        Create_interrogeIMT.BENEFICIAIRE.COUVERTURE = New Couverture_SI_REQMT
        ' Empty centre or fund codes become Nothing so they are not sent as empty strings. This
        ' also overwrites the shared globals themselves.
        If Code_Centre = "" Then Code_Centre = Nothing
        If Code_Caisse = "" Then Code_Caisse = Nothing

        Create_interrogeIMT.BENEFICIAIRE.COUVERTURE.EntiteGestion = Code_Centre
        Create_interrogeIMT.BENEFICIAIRE.COUVERTURE.Organisme = Code_Caisse
        Create_interrogeIMT.BENEFICIAIRE.COUVERTURE.GrandRegime = Code_Regime
        Return Create_interrogeIMT
    End Function

    ''' <summary>
    ''' Runs one lookup end to end: cache purge and reuse, service call, then parsing or error
    ''' handling. Every handled outcome reaches lanceCallBack, except the early exit when
    ''' common_service_initialization fails, which invokes no callback at all.
    ''' </summary>
    Public Sub interrogerMedecin(Optional ByVal methode As Structures_publiques_services.BasicCallbackMethode = Nothing, Optional ByVal frmSync As System.Windows.Forms.Form = Nothing)
        If frmSync IsNot Nothing Then IMTservice.frmSync = frmSync
        Try
            Dim path_dl As String = My.Application.Info.DirectoryPath & "\TLSI\Reponses_IMT\"

            If Not System.IO.Directory.Exists(path_dl) Then
                System.IO.Directory.CreateDirectory(path_dl)
            End If

            Dim directory As New DirectoryInfo(path_dl)
            ' Deletes every stored response last written before today, so the folder only ever
            ' holds files from the current day.
            For Each fi As FileInfo In directory.GetFiles()
                If fi.LastWriteTime.CompareTo(Date.Today) < 0 Then
                    fi.Delete()
                End If
            Next

            Dim datej As Date = GetDateText_YYYY_MM_DD_From_DD_MM_YYYY(Date.Now)
            ' Builds an eight-digit YYYYMMDD suffix: month 3 and day 5 format as "03" and "05".
            Dim datestr As String = Format(Year(datej), "0000") & Format(Month(datej), "00") & Format(datej.Day, "00")
            ' The cache key combines the insured NIR and its key, the birth date, rang and today's
            ' date. A later lookup for the same beneficiary on the same day finds the same file.
            Dim strNomFichier As String = NIR_Assure & Cle_NIR_Assure & Date_Naissance & rang & datestr

            Dim doc As New XmlDocument()

            Dim path_response_stored As String = path_dl + strNomFichier & ".xml"

            If forcerAppelDuService = False Then
                Try
                    If File.Exists(path_response_stored) Then
                        doc.Load(path_response_stored)
                        Dim Temps As XmlNodeList = doc.GetElementsByTagName("Temps", "urn:ir:si_infomt")
                        If Temps.Count = 0 Then
                            Temps = doc.GetElementsByTagName("Temps", "urn:ir:si_infomt")
                        End If

                        ' Converts the stored Temps text implicitly to a Date. A missing node or
                        ' unparsable text throws, and the Catch below logs it and falls through to
                        ' a live call.
                        Dim mydate As Date = Temps(0).InnerText
                        ' DateDiff counts day boundaries from today to the stored time. A stored
                        ' Temps from yesterday gives -1 and forces a live call; today or later
                        ' gives 0 or more and reuses the file.
                        Dim diff As Long = DateDiff(DateInterval.Day, Date.Today, mydate)

                        If (diff >= 0) Then
                            ' Copies the cached answer to IMTResponse.xml, so any code reading
                            ' that file sees the same content as after a live call.
                            doc.Save(Application.StartupPath & "/TLSI/IMTResponse.xml")
                            handle_IMT_response(methode, path_response_stored)
                            Exit Sub
                        End If
                    End If
                Catch ex1 As Exception
                    ' A failure while reading the cache is only logged; execution continues to the
                    ' service call.
                    Dim msg As String
                    If ex1.InnerException Is Nothing Then
                        msg = "exception dans appeler IMT : " & ex1.Message + " " + ex1.StackTrace
                    Else
                        msg = "exception dans appeler IMT : " & ex1.Message + " " + ex1.InnerException.Message + " " + ex1.StackTrace
                    End If

                    Log(msg)
                End Try
            End If

            ' The binding and the endpoint address both come from AdresseLPS.
            Dim medecin As DMTServiceClient = New DMTServiceClient(LiaisonTeleservice(AdresseLPS()), New EndpointAddress(AdresseLPS()))
            Dim securityHead As SecurityHeaderType = New SecurityHeaderType
            Dim compteurreq As Long = 0
            Dim logentry = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;DEB;" & Format(compteurreq, "00000000") & vbNewLine
            My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiIMT.log", logentry, True)
            Dim datalogging As Int32 = GetPrivateProfileInt("FisiHRI", "tracexmlrq", 0, tcecini)
            ' Strips leading zeros, then pads back to 12 digits: "000123" becomes "123", then
            ' "000000000123".
            Dim numcartens As String = numserie.ToString.TrimStart("0").PadLeft(12, "0")
            Dim numeroidTracecode As String = identifiant_Type + cle_Identifiant_Type
            ' In replacement mode the replaced practitioner's identifier is used, and TELTAREX also
            ' appends its key.
            If structures_publiques_cps.moderemplacement = 1 Then
                If nomApplication = "TELTAREX" Then
                    numeroidTracecode = identremplace + cleidentremplace
                Else
                    numeroidTracecode = identremplace
                End If
            End If

            ' If initialisation of the shared service state fails, the method returns without
            ' setting any status or invoking the callback.
            If Not common_service_initialization(useVitale, numeroidTracecode, Code_specialite, type_Id_National & id_National, numserie.PadLeft(12, "0"), compteur, G_resCPS, G_resVitale, medecin.Endpoint, "", "") Then
                Exit Sub
            End If

            Dim LPSContext As ContexteLPS
            ' The LPS context values depend on the application name and on whether accreditation
            ' mode or a test card is active, giving four fixed combinations.
            If nomApplication = "TELTAREX" Then
                Dim versionMac As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor.ToString("00")
                If encoursagrement = 1 Or carte_de_test Then
                    LPSContext = CreateContexteLPS(type_Id_National & id_National, "TELTAREX", "LTS07NF19AW0", "9.01", versionMac)
                Else

                    LPSContext = CreateContexteLPS(type_Id_National & id_National, "TELTAREX", "LTS07NF19EW1", "9.04", versionMac)
                End If
            Else
                If encoursagrement = 1 Or carte_de_test Then
                    LPSContext = CreateContexteLPS(type_Id_National & id_National, "TRANSCAM", "TRN00NF12AW0", "2.07", versiontc)
                Else
                    LPSContext = CreateContexteLPS(type_Id_National & id_National, "TRANSCAM", "TRN00NF12CW1", "2.15", versiontc)
                End If
            End If
            Try
                Dim bamctxt As ContexteBAM = Create_Bam(type_Id_National & id_National, False)
                Dim requete As SI_REQMT_SI_REQMT = Create_interrogeIMT()

                If requete.Temps.ToString Is Nothing Or requete.ToString = "" Then
                    Throw New System.Exception("<Temps> incorrect ou non défini, appel du service impossible")
                End If

                ' Writes the outgoing request to testIMT.xml as a trace copy before sending.
                SerializeToFile(cheminInstanceApplication & "/TLSI/testIMT.xml", requete, "https://qualiflps.services-ps.ameli.fr/lps")
                Dim laRequete As New InfoMTRequest(LPSContext, securityHead, bamctxt, CreateMessageID(), requete)
                Dim retour As InfoMTResponse

                ' With INI agrement/injection set to 1 no request is sent. The user is prompted to
                ' place a response file, which handle_IMT_response then reads from
                ' IMTResponse.xml; the per-day cache is not written in this mode.
                If Not GetPrivateProfileInt("agrement", "injection", 0, tcecini) = 1 Then
                    retour = medecin.LireMT(laRequete)
                    SerializeToFile(cheminInstanceApplication & "/TLSI/IMTResponse.xml", retour, "https://qualiflps.services-ps.ameli.fr/lps")
                    ' This second copy under the cache key is what the next same-day call reuses
                    ' without contacting the service.
                    SerializeToFile(path_response_stored, retour, "https://qualiflps.services-ps.ameli.fr/lps")
                Else
                    structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Injecter le fichier et appuyer sur ok", PopupErreurType.OK, "")
                End If
                ' Without a path, handle_IMT_response reads IMTResponse.xml, which was just
                ' written above or injected by the user.
                handle_IMT_response(methode)

                Exit Sub
            Catch ex As System.ServiceModel.FaultException
                Dim errorcode As String = ""
                Dim errmsg As String = GetMessageFault(ex, errorcode)
                ' LPSContext was assigned before the inner Try, so it is available for the log
                ' line.
                logentry = Date.Now.ToLongDateString() + ": message id = " + LPSContext.Id + ": cps = " & id_National & ": lpsInst = " + LPSContext.LPS.Instance + " : erreur = " + errmsg
                My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiIMT.log", logentry, True)
                If directCall Then
                    Dim encodageIMTCodeNational As New System.Text.UTF8Encoding(True)
                    ' File number 98 opens IMTResponse.xml for Output, which truncates it, so the
                    ' error document replaces any earlier response. Code and message are escaped
                    ' with SecurityElement.Escape.
                    FileOpen(98, Application.StartupPath & "\TLSI\IMTResponse.xml", Microsoft.VisualBasic.OpenMode.Output)
                    PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                    PrintLine(98, "<errors>")
                    PrintLine(98, "     <error>")
                    PrintLine(98, "         <code>" & System.Security.SecurityElement.Escape(errorcode) & "</code>")
                    PrintLine(98, "         <message>" & System.Security.SecurityElement.Escape(errmsg) & "</message>")
                    PrintLine(98, "     </error>")
                    PrintLine(98, "</errors>")
                    FileClose(98)
                End If
                medecinIMT.message = errmsg
                gereErreur(methode)

                Exit Sub
            End Try
        Catch ex1 As System.ServiceModel.CommunicationObjectAbortedException
            medecinIMT.message = ex1.Message
            gereErreur(methode)
        Catch ex As CommunicationException
            Dim MsgErr As String = ex.Message
            ' A 500 ms ping is used to tell a general network outage apart from a service error.
            ' Any non-success reply, or an exception from the ping itself, replaces the message
            ' with a connectivity hint.
            Dim googlePingr1 As New System.Net.NetworkInformation.Ping
            Try
                Dim googleRep1 = googlePingr1.Send("google.fr", 500)
                If googleRep1.Status <> System.Net.NetworkInformation.IPStatus.Success Then
                    MsgErr = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
                End If
            Catch ex2 As Exception
                MsgErr = "Votre connexion Internet semble ne pas fonctionner. Veuillez verifier vos branchements"
            End Try
            Dim logentry As String = Date.Now.ToLongDateString() + ": cps = " + id_National + " : erreur = " + MsgErr
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiIMT.log", logentry, True)
            If directCall Then
                Dim encodageIMTCodeNational As New System.Text.UTF8Encoding(True)
                FileOpen(98, Application.StartupPath & "\TLSI\IMTResponse.xml", Microsoft.VisualBasic.OpenMode.Output)
                PrintLine(98, "<?xml version=""1.0"" encoding=""ISO8859-1"" ?>")
                PrintLine(98, "<errors>")
                PrintLine(98, "     <error>")
                PrintLine(98, "         <code></code>")
                PrintLine(98, "         <message>" & MsgErr & "</message>")
                PrintLine(98, "     </error>")
                PrintLine(98, "</errors>")
                FileClose(98)
            End If
            ' As on the fault path, the callback always runs here, whatever directCall is.
            medecinIMT.message = MsgErr
            gereErreur(methode)
        Catch ex As ThreadAbortException
            ' On .NET Framework a ThreadAbortException is rethrown automatically when this Catch
            ' block ends, so the callback here runs just before the abort continues.
            Dim logentry As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;Thread Aborted" & vbNewLine
            My.Computer.FileSystem.WriteAllText(Application.StartupPath & "/TLSI/FisiIMT.log", logentry, True)
            gereErreur(methode)
        Catch ex As Exception
            Dim logentry As String = Format(Now, "dd/MM/yyyy;HH:mm:ss:ff") & ";REQUETE;ERR;" & ex.Message & vbNewLine
            My.Computer.FileSystem.WriteAllText(cheminInstanceApplication & "/TLSI/FisiIMT.log", logentry, True)
            ' Any other exception is reported to the user as an unreadable or badly inserted CPS,
            ' while the real message goes only to the log.
            medecinIMT.message = "CPS illisible ou mal introduite. " + Environment.NewLine + "Veuillez relire la CPS via le bouton du menu "
            gereErreur(methode)
        End Try

    End Sub


    ''' <summary>
    ''' Shared error exit: marks the execution status as an error and stamps medecinIMT with the
    ''' local time, then notifies the caller. The result status statutIMT_result is not changed
    ''' here.
    ''' </summary>
    Public Sub gereErreur(ByVal methode As Structures_publiques_services.BasicCallbackMethode)
        statutIMT_exec = statutIMTType.EnErreur
        medecinIMT.temps = Date.Now
        lanceCallBack(methode)

    End Sub

    ''' <summary>
    ''' A Nothing callback makes this a no-op, including the initOK wait.
    ''' </summary>
    Public Sub lanceCallBack(ByVal methode As Structures_publiques_services.BasicCallbackMethode)
        If Not methode Is Nothing Then
            If Not nomApplication = "TELTAREX" Then
                ' Outside TELTAREX this polls every 200 ms with no timeout, blocking the calling
                ' thread until initOK is set.
                While Not initOK
                    System.Threading.Thread.Sleep(200)
                End While
            End If
            ' This is the module-level frmSync, which interrogerMedecin sets from its parameter
            ' of the same name when one is given. Invoke runs the callback on that form's thread
            ' and waits for it.
            If frmSync Is Nothing Then
                methode()
            Else
                frmSync.Invoke(methode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses a LireMT response file into a fresh medecinIMT, maps the returned code to the two
    ''' status globals and then invokes the callback. It is used by both the cached and the live
    ''' paths.
    ''' </summary>
    Public Sub handle_IMT_response(ByVal methode As Structures_publiques_services.BasicCallbackMethode, Optional ByVal path_reponse As String = Nothing)
        Dim doc = New XmlDocument

        If Not path_reponse = Nothing Then
            doc.Load(path_reponse)
        Else
            doc.Load(cheminInstanceApplication & "\TLSI\IMTResponse.xml")
        End If

        ' Takes the first SI_INFOMT element anywhere under the root. If there is none, ReqAClore
        ' is Nothing and the loop below throws to the caller.
        Dim ReqAClore As XmlNode = doc.DocumentElement.GetElementsByTagName("SI_INFOMT")(0)
        medecinIMT = New MTstructure
        For Each reponse As XmlNode In ReqAClore.ChildNodes
            ' Matching is on the upper-cased local name, so namespace prefixes and letter case in
            ' the response do not matter.
            Select Case reponse.LocalName.ToUpper
                Case "BENEFICIAIRE"
                    For Each noeudbeneficiaire As XmlNode In reponse.ChildNodes
                        Select Case noeudbeneficiaire.LocalName.ToUpper
                            Case "NIROD"
                                For Each nirassure As XmlNode In noeudbeneficiaire.ChildNodes
                                    Select Case nirassure.LocalName.ToUpper
                                        Case "NUM"
                                            medecinIMT.nirBeneficiaire = nirassure.InnerText
                                        Case "CLE"
                                            medecinIMT.cleBeneficiaire = nirassure.InnerText
                                    End Select
                                Next
                            Case "DATENAI"
                                medecinIMT.dateBeneficiaire = noeudbeneficiaire.InnerText

                            Case "RANGNAI"
                                medecinIMT.rangBeneficiaire = noeudbeneficiaire.InnerText

                            Case "IMT"
                                For Each noeudIMT As XmlNode In noeudbeneficiaire.ChildNodes
                                    Select Case noeudIMT.LocalName.ToUpper
                                        Case "IDENTIFIANT"
                                            ' The identifier type is found by searching the whole
                                            ' element markup for ADELI, then PSAM, then RPPS. The
                                            ' first match wins, and an identifier containing none
                                            ' of the three is ignored.
                                            If noeudIMT.OuterXml.ToString.Contains("ADELI") Then
                                                medecinIMT.idAdeli = noeudIMT.InnerText
                                            ElseIf noeudIMT.OuterXml.ToString.Contains("PSAM") Then
                                                medecinIMT.idPsam = noeudIMT.InnerText
                                            ElseIf noeudIMT.OuterXml.ToString.Contains("RPPS") Then
                                                medecinIMT.idRPPS = noeudIMT.InnerText
                                            End If
                                        Case "NOMUSAGE"
                                            medecinIMT.Nom = noeudIMT.InnerText
                                        Case "PRENOM"
                                            medecinIMT.Prenom = noeudIMT.InnerText
                                        Case "ADRESSE"
                                            For Each champAdresse As XmlNode In noeudIMT.ChildNodes
                                                Select Case champAdresse.LocalName.ToUpper
                                                    Case "COMPLEMENT"
                                                        medecinIMT.complement = champAdresse.InnerText
                                                    Case "NUMEROVOIE"
                                                        medecinIMT.numAddresse = champAdresse.InnerText
                                                    Case "NOMVOIE"
                                                        medecinIMT.nomVoie = champAdresse.InnerText
                                                    Case "CODEPOSTAL"
                                                        medecinIMT.codePostal = champAdresse.InnerText
                                                    Case "COMMUNE"
                                                        medecinIMT.commune = champAdresse.InnerText
                                                    Case "INDICEREPETITION"
                                                        medecinIMT.repetition = champAdresse.InnerText
                                                    Case "CODEPAYS"
                                                        medecinIMT.pays = champAdresse.InnerText
                                                    Case "TYPEVOIE"
                                                        medecinIMT.typeVoie = champAdresse.InnerText
                                                End Select
                                            Next
                                    End Select
                                Next
                        End Select
                    Next
                Case "MESSAGE"
                    For Each messageID As XmlNode In reponse.ChildNodes
                        Select Case messageID.LocalName.ToUpper
                            Case "CODE"
                                medecinIMT.code = messageID.InnerText
                            Case "LIBELLE"
                                medecinIMT.message = messageID.InnerText
                        End Select
                    Next
                Case "TEMPS"
                    ' Reads Temps as UTC, whereas gereErreur stores local time in the same field.
                    medecinIMT.temps = Xml.XmlConvert.ToDateTime(reponse.InnerText, XmlDateTimeSerializationMode.Utc)
            End Select
        Next

        ' Only "00" (found) and "10" (not found) are recognised. Any other code, including an
        ' empty one when no MESSAGE element was present, is treated as an error.
        Dim statutI As String = medecinIMT.code
        Select Case statutI
            Case "00"
                statutIMT_result = statutIMTResult.MédecinTrouvé
                statutIMT_exec = statutIMTType.MédecinTrouvé
            Case "10"
                statutIMT_result = statutIMTResult.MédecinNonTrouvé
                statutIMT_exec = statutIMTType.MédecinNonTrouvé
            Case Else
                statutIMT_result = statutIMTResult.EnErreur
                statutIMT_exec = statutIMTType.EnErreur
        End Select
        ' The callback runs only after both status globals are set, so it can read them.
        lanceCallBack(methode)
    End Sub
End Module
