' Processes received secure-messaging folders, each holding an entete.txt header plus attachments,
' and files their content into patient records through the Communication_librairie object.
' interpreteMessageDossierLoc drives traiteMessage and, on success, marks the folder as handled by
' renaming it with a "__" prefix. traiteMessage reads the header and classifies the message as
' XDM/CDA, HPRIM (HNET) or DGS-Urgent. It routes each attachment to chargerFichierCDALoc,
' chargerFichierHNET or the urgent-message window, then attaches PDFs or plain files in a second
' pass. The module-level CDAEnCours carries the last parsed CDA between these calls, so
' traiteMessage clears it at the start of each message.
Option Compare Text

Imports System.IO
Imports System.IO.Compression
Imports System.Text

''' <summary>
''' Option Compare Text makes "=" and "&lt;&gt;" on strings in this module ignore case, so checks
''' such as the "entete.txt" and "__" comparisons match any case. String.Contains calls stay
''' case-sensitive, which is why the sender line is upper-cased before those tests.
''' </summary>
Public Module traiterMessage
    ''' <summary>
    ''' Metadata of the last CDA loaded by chargerFichierCDALoc, or Nothing when that document came
    ''' without METADATA.XML.
    ''' </summary>
    Public metaDataEnCours As DMPLibrary.Tools.CDAReader.CDAMetadonnees
    ''' <summary>
    ''' Last CDA parsed by chargerFichierCDALoc; traiteMessage resets it per message and copies its
    ''' patient into the identity used for filing, and chargerFichierHNET reuses it as the target
    ''' for biology results.
    ''' </summary>
    Public CDAEnCours As DMPLibrary.Tools.CDAReader.CDAFile
    ''' <summary>
    ''' Every processing path delegates to this object, so it must be assigned before any message is
    ''' handled; traiteMessage calls setMedecin on it unconditionally.
    ''' </summary>
    Public Communication_librairie As Communication_Interface
    ''' <summary>
    ''' While negative (the default), traiteMessage clears aj_emetteur and aj_secu_patient at the
    ''' start of every message; at 0 or more they survive from a previous message.
    ''' </summary>
    Public forcerIdentPatientCDA As Integer = -1
    Public erreurVerifierNir As Boolean = False

    ''' <summary>
    ''' Handles one message folder and, when traiteMessage reports success, renames it to "__" plus
    ''' its name; failed messages keep their name, and folders lacking entete.txt are ignored.
    ''' </summary>
    Sub interpreteMessageDossierLoc(fol As String, Optional ajoutHistorique As Boolean = True)
        If File.Exists(fol & "/entete.txt") = True Then
            Dim blnAfficheLettreAvATC As Boolean = False
            ' Only this application name enables the DGS-Urgent window; the comparison ignores
            ' case.
            If nomApplication = "IXRANIX" Then
                blnAfficheLettreAvATC = True
            Else
                blnAfficheLettreAvATC = False
            End If
            Dim blnTraitement_OK = traiteMessage(fol, blnAfficheLettreAvATC, ajoutHistorique)
            If blnTraitement_OK = True Then
                If Directory.Exists(fol) Then
                    ' Prevents prefixing a folder twice, e.g. "__msg1" is left as is.
                    If Left(Path.GetFileName(fol), 2) <> "__" Then
                        Try
                            Dim rep As String = Path.GetDirectoryName(fol)
                            ' Takes the last path segment: for "C:\in\msg1", rep is "C:\in" and
                            ' nomRep is "msg1", giving "C:\in\__msg1".
                            Dim nomRep As String = fol.Substring(rep.Length + 1)
                            Directory.Move(fol, rep & "\" & "__" & nomRep)
                        Catch ex As Exception
                            ' If the rename fails, for instance because a "__" folder of that name
                            ' already exists, the processed folder is deleted with all its files
                            ' instead.
                            Directory.Delete(fol, True)
                        End Try
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads an HPRIM text attachment, or the header itself when it is the only file, saves its
    ''' biology results into the patient record matched by name and birth date, and returns the
    ''' identity used or Nothing. erreur is only ever set to True here, so the caller must
    ''' initialise it.
    ''' </summary>
    Function chargerFichierHNET(fichier As String, ByRef erreur As Boolean, infosPatient_Entree As Structures_publiques_services.INDIVIDU_INS) As Structures_publiques_services.INDIVIDU_INS
        Dim infosPatient As Structures_publiques_services.INDIVIDU_INS = Nothing
        Dim fi As IO.FileStream = System.IO.File.Open(fichier, FileMode.Open) ';fichier pour les DGS AMBU dont le fichier est un ANSI
        Dim str As String = StreamUtil.GetStandardStringFromStream(fi, False)
        fi.Close()
        Dim titre As String = Path.GetFileNameWithoutExtension(fichier)
        Dim cdaFile As DMPLibrary.Tools.CDAReader.CDAFile
        ' The header reaches this function only when it is the message's sole file; its first five
        ' lines are message header, not HPRIM data.
        If titre = "entete" Then
            Dim indexFin1, iFin As Integer
            indexFin1 = 0
            For iFin = 0 To 4 'enlever les 5 1ères lignes du fichier
                ' Each pass drops everything up to and including the next LF; when none is left,
                ' IndexOf gives -1 and Substring(0) leaves the text unchanged.
                indexFin1 = str.IndexOf(vbLf)
                str = str.Substring(indexFin1 + 1)
            Next
        End If
        'recupere le texte du fichier AMBU au format HPRIM
        Try
            ' Decoding failures are swallowed, leaving the raw text for the HPRIM parser.
            str = ServiceCommon.DecodeQuotedPrintablesWithEncodingSimple(Encoding.Default, str, "Q")
        Catch ex As Exception
        End Try
        ' Cleared before parsing so a name left from an earlier message is not reused by the
        ' lookup or by the identity built at the end.
        OutilsCommunication.nomPatient = ""
        OutilsCommunication.infosPatient(str, 0)


        ' Biology results go onto the CDA already loaded for this message when there is one,
        ' otherwise onto a fresh document.
        If CDAEnCours IsNot Nothing Then
            cdaFile = CDAEnCours
        Else
            cdaFile = New DMPLibrary.Tools.CDAReader.CDAFile
        End If
        cdaFile.titre = titre
        If cdaFile.titre = "entete" Then
            cdaFile.titre = "Resultat de Biologie prélevé le " & datePreleve
        End If

        'Boucler sur les RES pour créer chaque document :
        Dim nbRes As Double = 1

        Call TalmeraLectureHprim.LectureFichier(str, nbRes)

        'on supprime le premier élément du tableau
        Dim tabVariablesUnBiologie As New List(Of DMPLibrary.Tools.CDAReader.var_biologie)(TalmeraLectureHprim.resultats)
        ' The copy leaves TalmeraLectureHprim.resultats untouched; dropping its first entry
        ' requires resultats to hold at least one, otherwise RemoveAt throws.
        tabVariablesUnBiologie.RemoveAt(0)
        cdaFile.variables = tabVariablesUnBiologie

        cdaFile.datePrelevement = datePreleve
        cdaFile.personnePrelevement = New DMPLibrary.Tools.CDAReader.clUnePersonne
        cdaFile.personnePrelevement.nom = laboHPRIM

        ' A negative number means no match on the names and birth date parsed from the HPRIM text.
        Dim numPatient As Integer = teleservices_dossier_patient.getNumPatient(nomNaissancePatient, OutilsCommunication.nomPatient, prenomPatient, dateNaissPatient, "")
        If numPatient < 0 Then
            Call Log("Patient non trouvé : nom Naissance Patient " & nomNaissancePatient & ", nom Patient = " & OutilsCommunication.nomPatient & ", prenom Patient = " & prenomPatient & ", date Naissance = " & dateNaissPatient)
            Call Log("Recherche Patient : nom Naissance Patient " & infosPatient_Entree.nom_naissance & ", nom Patient = " & infosPatient_Entree.nom_utilise & ", prenom Patient = " & infosPatient_Entree.prenom & ", date Naissance = " & infosPatient_Entree.DateNaissance)
            ' Second attempt with the identity taken from the message header; on a match that
            ' identity is returned so the caller keeps filing under it.
            numPatient = teleservices_dossier_patient.getNumPatient(infosPatient_Entree.nom_naissance, infosPatient_Entree.nom_utilise, infosPatient_Entree.prenom, infosPatient_Entree.DateNaissance, "")
            If numPatient >= 0 Then 'Correction du message dans l'annuaire : récupération des informations du patient
                infosPatient = infosPatient_Entree
            End If
        End If
        ' Save failures are logged and reported through erreur rather than thrown, so the caller
        ' continues with the other attachments.
        If numPatient >= 0 Then
            Try
                Communication_librairie.saveVariablesBio(cdaFile, numPatient)
                'Integration dans le dossier patient 
            Catch ex As Exception
                Call Log(ex.Message & vbCrLf & ex.StackTrace)
                erreur = True
            End Try
        Else
            Call Log("Patient non trouvé : nom Naissance Patient " & nomNaissancePatient & ", nom Patient = " & OutilsCommunication.nomPatient & ", prenom Patient = " & prenomPatient & ", date Naissance = " & dateNaissPatient)
            erreur = True
        End If
        ' When no header identity was adopted but the HPRIM text yielded a name, an identity is
        ' rebuilt from the parsed values; with neither, Nothing is returned and the caller keeps
        ' its own identity.
        If OutilsCommunication.nomPatient.Length > 0 And infosPatient Is Nothing Then
            infosPatient = New Structures_publiques_services.INDIVIDU_INS()
            infosPatient.nom_naissance = OutilsCommunication.nomPatient
            infosPatient.prenom = prenomPatient
            infosPatient.DateNaissance = dateNaissPatient
            infosPatient.NirIndividu = nirPatientHPRIM
        End If
        Return infosPatient
    End Function

    ''' <summary>
    ''' Imports a standalone CDA zip with no header and returns True only when the archive holds a
    ''' document XML that loads without error; an archive holding only METADATA.XML or SIGN.XML
    ''' yields False.
    ''' </summary>
    Function traiteCDAZip(fichier As String) As Boolean
        Dim result As Boolean = False

        Dim fichierStr As FileStream = New FileStream(fichier, FileMode.Open)
        Dim zipStr As ZipArchive = Nothing
        Try
        zipStr = New ZipArchive(fichierStr, ZipArchiveMode.Read)

        Dim memMetaData As MemoryStream = Nothing
        Dim memIhe_xdm As MemoryStream = Nothing

        For Each entry In zipStr.Entries
            ' Directory entries have an empty Name and are skipped; the "XML" suffix test ignores
            ' case.
            If entry.Name.Length > 0 Then
                If Right(entry.Name, 3).ToUpper = "XML" Then
                    Dim fi1 As Stream = entry.Open
                    If entry.Name.ToUpper = "METADATA.XML" Then
                        memMetaData = New MemoryStream()
                        memMetaData.SetLength(entry.Length)
                        StreamUtil.CopyTo(fi1, memMetaData)
                        ' Rewinds the buffer so the CDA reader starts at its first byte rather
                        ' than where the copy ended.
                        memMetaData.Position = 0
                    ElseIf entry.Name.ToUpper = "SIGN.XML" Then
                    Else
                        ' Any XML other than metadata and signature is taken as the CDA document;
                        ' if several exist, the last one read replaces the earlier ones.
                        memIhe_xdm = New MemoryStream()
                        memIhe_xdm.SetLength(entry.Length)
                        StreamUtil.CopyTo(fi1, memIhe_xdm)
                        memIhe_xdm.Position = 0
                    End If
                    fi1.Close()
                End If
            End If


        Next


        If Not memIhe_xdm Is Nothing Then

            Dim erreurTraitement As Boolean = False

            ' No header exists here, so a fixed sender label and no patient identity are passed.
            Dim patientInconnu As String = chargerFichierCDALoc(memIhe_xdm, memMetaData, fichier, "emetteur", erreurTraitement, Nothing)

            memIhe_xdm.Close()

            If erreurTraitement Then

                ' Records the file in the history as a CDA whose patient could not be matched.
                Communication_librairie.ajouteHistoriqueCDAPatientInconnuDeCDA(fichier)
                result = False
            Else
                result = True
            End If

        End If


        Finally
            If zipStr IsNot Nothing Then
                zipStr.Dispose()
            End If
            zipStr = Nothing

            fichierStr.Close()
            fichierStr = Nothing
        End Try
        Return result

    End Function
    ''' <summary>
    ''' Parses the CDA, publishes it and its metadata in CDAEnCours and metaDataEnCours, and hands
    ''' the raw stream to chargerFichierCDA, whose returned string traiteMessage uses to update the
    ''' document history. It sets annule itself only when the CDA cannot be read or names no
    ''' patient.
    ''' </summary>
    Function chargerFichierCDALoc(memPJ As MemoryStream, memPJMetaData As MemoryStream, folderPath As String, emetteur As String, ByRef annule As Boolean, infosPatient As Structures_publiques_services.INDIVIDU_INS) As String
        If Not memPJMetaData Is Nothing Then
            metaDataEnCours = DMPLibrary.Tools.CDAReader.getBinaryFileFromCDAMetaData(memPJMetaData)
        Else
            metaDataEnCours = Nothing
        End If
        Dim cda = DMPLibrary.Tools.CDAReader.getBinaryFileFromCDA(memPJ)
        ' Assigned before the checks, so after a failed parse CDAEnCours is Nothing and the
        ' previous message's document is not reused.
        CDAEnCours = cda
        If cda Is Nothing Then
            Call Log("Impossible de charger le CDA")
            annule = True
            Return ""
        End If
        If cda.patient Is Nothing Then
            Call Log("Pas de Patient dans le CDA")
            annule = True
            Return ""
        End If
        Return Communication_librairie.chargerFichierCDA(memPJ, folderPath, emetteur, annule)
    End Function

    ''' <summary>
    ''' Returns whether every step succeeded; it may return False early on an unmatched CDA or a
    ''' failed attachment, skipping the remaining files.
    ''' </summary>
    Function traiteMessage(folderPath As String, Optional afficheDGSUrgent As Boolean = False, Optional ajoutHistorique As Boolean = True) As Boolean
        If forcerIdentPatientCDA < 0 Then
            aj_emetteur = Nothing
            aj_secu_patient = Nothing
        End If

        Dim fi As New FileStream(folderPath & "/entete.txt", FileMode.Open)
        Dim message As String = StreamUtil.GetStandardStringFromStream(fi, False)
        fi.Close()
        Dim avecXML As Boolean = False
        ' Marker of an XDM header with CDA attachment; String.Contains is case-sensitive.
        Dim signatureRecherchee As String = "XDM/1.0/DDM"
        If message.Contains(signatureRecherchee) Then
            avecXML = True
        End If
        Dim avecHPM As Boolean = False
        Dim signatureRecherchee2 As String = "HNET.1/MSG"
        If message.Contains(signatureRecherchee2) Then
            avecHPM = True
        End If
        Call Log("Traitement du message " + folderPath)
        Dim mssIdPatient As String = ""
        Dim lines() As String = message.Split(vbCr)
        For k As Integer = 0 To lines.Count - 1
            lines(k) = lines(k).Replace(Chr(10), "")
        Next
        Communication_librairie.setMedecin(lines(0))
        If lines.Count > 2 Then
            mssIdPatient = lines(2)
        End If

        erreurVerifierNir = False
        Dim passageReussi As Boolean = True
        Dim pjPDF As Boolean = False
        CDAEnCours = Nothing
        ' Messages from this sender are treated as HPRIM even without the HNET marker.
        If lines(1).ToUpper.Contains("INTEROP-MSSANTE.APICRYPT.ORG") Then
            avecHPM = True
        End If

        Dim infosPatient = OutilsCDA.getInformationsPatient(lines)
        Call Log("Infos patients dans entete message Nom = " & infosPatient.nom_naissance & ", Prenom = " & infosPatient.prenom)

        Dim listeFichiers = Directory.EnumerateFiles(folderPath)
        ' A header-only message fails unless it is HPRIM, but processing still continues below.
        If listeFichiers.Count = 1 And avecHPM = False Then
            passageReussi = False
            Call Log("Le message ne contient pas de pièces jointes, il sera ignoré")
        End If

        For Each pj As String In listeFichiers
            ' The header is skipped only when other files exist; when alone it goes through the
            ' branches below, e.g. into chargerFichierHNET for an HPRIM message.
            If Path.GetFileName(pj) = "entete.txt" And listeFichiers.Count > 1 Then

            Else
                If Path.GetExtension(pj).ToUpper = ".ZIP" Then
                    Dim fichierStr As FileStream = New FileStream(pj, FileMode.Open)
                    Dim zipStr As ZipArchive = Nothing
                    Try
                    zipStr = New ZipArchive(fichierStr, ZipArchiveMode.Read)
                    ' Only an IHE_XDM.ZIP in an XDM message is read; other zips are opened and
                    ' closed unprocessed, and are attached in the second pass only if the message
                    ' is neither XDM nor HPRIM.
                    If avecXML And Path.GetFileName(pj).ToUpper.Contains("IHE_XDM.ZIP") Then
                        Dim memMetaData As MemoryStream = Nothing
                        Dim memIhe_xdm As MemoryStream = Nothing

                        For Each entry In zipStr.Entries
                            If entry.Name.Length > 0 Then
                                If Right(entry.Name, 3).ToUpper = "XML" Then
                                    Dim fi1 As Stream = entry.Open
                                    If entry.Name.ToUpper = "METADATA.XML" Then
                                        memMetaData = New MemoryStream()
                                        memMetaData.SetLength(entry.Length)
                                        StreamUtil.CopyTo(fi1, memMetaData)
                                        memMetaData.Position = 0
                                    ElseIf entry.Name.ToUpper = "SIGN.XML" Then
                                    Else
                                        memIhe_xdm = New MemoryStream()
                                        memIhe_xdm.SetLength(entry.Length)
                                        StreamUtil.CopyTo(fi1, memIhe_xdm)
                                        memIhe_xdm.Position = 0
                                    End If
                                    fi1.Close()
                                End If
                            End If
                        Next
                        Try
                            If Not memIhe_xdm Is Nothing Then
                                Dim erreurTraitement As Boolean = False
                                Call Log("chargement Fichier CDA")
                                Dim patientInconnu As String = chargerFichierCDALoc(memIhe_xdm, memMetaData, folderPath, lines(1), erreurTraitement, infosPatient)
                                If erreurTraitement Then
                                    passageReussi = False
                                    If ajoutHistorique Then
                                        If Not CDAEnCours Is Nothing Then
                                            ' The history entry uses the patient named in the CDA
                                            ' instead of the header's; CDA sex "M" maps to "H",
                                            ' anything else to "F".
                                            infosPatient.nom_naissance = CDAEnCours.patient.nom
                                            infosPatient.nom_utilise = CDAEnCours.patient.nomUtilise
                                            infosPatient.prenom = CDAEnCours.patient.prenom
                                            infosPatient.DateNaissance = CDAEnCours.patient.dateNaissanceStr
                                            infosPatient.sexe = IIf(CDAEnCours.patient.sexe = "M", "H", "F")
                                            infosPatient.LieuNaissance = fonctionsCommunes.videsinothing(CDAEnCours.patient.adresseNaissance?.lieuInsee)
                                        End If
                                        Communication_librairie.ajouteHistoriqueCDAPatientInconnu(folderPath, mssIdPatient, lines(1), infosPatient)
                                    End If
                                    ' Streams are released and the locals set to Nothing before
                                    ' returning so the Finally blocks skip them; remaining
                                    ' attachments are not processed.
                                    memIhe_xdm.Close()
                                    If Not memMetaData Is Nothing Then
                                        memMetaData.Close()
                                    End If
                                    zipStr.Dispose()
                                    zipStr = Nothing
                                    fichierStr.Close()
                                    fichierStr = Nothing
                                    Return False
                                Else
                                    For Each fichierSuppl In listeFichiers
                                        If Path.GetExtension(fichierSuppl).ToUpper = ".PDF" Then
                                            pjPDF = True
                                            Exit For
                                        End If
                                    Next

                                    ' The history update is skipped only for a "SYNTH" CDA
                                    ' accompanied by a PDF anywhere in the folder; otherwise a
                                    ' non-empty string returned by chargerFichierCDA is recorded.
                                    If pjPDF = False Or CDAEnCours.codeTypeCDA <> "SYNTH" Then
                                        'ajouter la correspondance entre le GUID dans le fichier cda et l'id du fichier /message dans l'historique
                                        If patientInconnu.Length > 0 Then
                                            Communication_librairie.majHistoriqueDocument(patientInconnu)
                                        End If

                                    End If


                                End If
                            End If
                        Catch ex As Exception
                            passageReussi = False
                            ' The message box blocks until dismissed, and the message is marked as
                            ' failed.
                            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
                        Finally
                            If Not memIhe_xdm Is Nothing Then
                                memIhe_xdm.Close()
                            End If
                            If Not memMetaData Is Nothing Then
                                memMetaData.Close()
                            End If
                        End Try
                    End If
                    Finally
                        If zipStr IsNot Nothing Then
                            zipStr.Dispose()
                        End If
                        zipStr = Nothing
                        If fichierStr IsNot Nothing Then
                            fichierStr.Close()
                        End If
                        fichierStr = Nothing
                    End Try
                ElseIf lines(1).ToUpper.Contains("DGS-URGENT") Then
                    ' Because this sender test precedes the HPRIM test, files of a DGS-Urgent
                    ' message are never parsed as HPRIM, and the window opens once per non-zip
                    ' file reaching here.
                    If afficheDGSUrgent Then
                        'si le fichier est de type DGS-Urgent
                        'afficher la fenetre MessageUrgent s'il arrive
                        Dim ind1 As Integer = message.IndexOf(vbCrLf)
                        ' Finds the third CRLF to skip three header lines: for
                        ' "A\r\nB\r\nC\r\nbody", ind1=1, ind2=4, ind3=7 and the text shown is
                        ' "\r\nbody". With fewer than three CRLFs, ind3 becomes the length and the
                        ' text is empty.
                        Dim ind2 As Integer = If(ind1 < 0, -1, message.IndexOf(vbCrLf, ind1 + 1))
                        Dim ind3 As Integer = If(ind2 < 0, -1, message.IndexOf(vbCrLf, ind2 + 1))
                        If ind3 < 0 Then ind3 = message.Length
                        Dim msgSupprEntete = message.Substring(ind3, message.Length - ind3)
                        Try
                            Call MessageUrgent._MessageUrgent(msgSupprEntete)
                        Catch ex As Exception
                            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                ElseIf avecHPM And (Path.GetExtension(pj).ToUpper = ".TXT" Or Path.GetExtension(pj).ToUpper = ".HPM") And Not pj.Contains("verifKO.txt") Then
                    Call Log("chargerFichierHNET str = " + pj)
                    Dim erreur As Boolean = False
                    ' The header identity is the fallback and is replaced when chargerFichierHNET
                    ' returns one, so later files and the second pass file under that patient.
                    Dim infosPatient2 As Structures_publiques_services.INDIVIDU_INS = chargerFichierHNET(pj, erreur, infosPatient)
                    If Not infosPatient2 Is Nothing Then
                        infosPatient = infosPatient2
                    End If
                    If erreur Then
                        passageReussi = False
                    End If
                End If
            End If
        Next
        ' Second pass: attaches PDFs for every message type and, for messages that are neither XDM
        ' nor HPRIM, all files; nothing is attached when no identity is known.
        For Each pj As String In listeFichiers
            If Path.GetFileName(pj) <> "entete.txt" Then
                If (CDAEnCours Is Nothing And avecXML = False And avecHPM = False) Or Path.GetExtension(pj).ToUpper = ".PDF" Then
                    If infosPatient Is Nothing Then
                    Else
                        If Path.GetExtension(pj).ToUpper = ".PDF" Then
                            pjPDF = True
                        End If
                        ' For XDM messages the CDA's patient, including its id as NIR, overrides
                        ' the header identity used for filing.
                        If avecXML = True Then
                            If Not CDAEnCours Is Nothing Then
                                infosPatient.nom_naissance = CDAEnCours.patient.nom
                                infosPatient.nom_utilise = CDAEnCours.patient.nomUtilise
                                infosPatient.prenom = CDAEnCours.patient.prenom
                                infosPatient.DateNaissance = CDAEnCours.patient.dateNaissanceStr
                                infosPatient.sexe = IIf(CDAEnCours.patient.sexe = "M", "H", "F")
                                infosPatient.LieuNaissance = fonctionsCommunes.videsinothing(CDAEnCours.patient.adresseNaissance?.lieuInsee)

                                infosPatient.NirIndividu = CDAEnCours.patient.id
                            End If
                        End If
                        ' Filled only when still unset, so with forcerIdentPatientCDA at 0 or more
                        ' the values from an earlier message are kept.
                        If aj_emetteur = Nothing Then
                            aj_emetteur = lines(1)
                        End If
                        If aj_secu_patient = Nothing Then
                            aj_secu_patient = infosPatient.NirIndividu
                        End If
                        Call Log("Ajout de la pieces jointe " & pj & " dans le dossier patient pour : " & infosPatient.nom_naissance.ToUpper & " " & infosPatient.prenom.ToLower & " (" & infosPatient.DateNaissance & ")")
                        ' A failed attachment stops processing at once, leaving later files
                        ' unattached and the folder not renamed by interpreteMessageDossierLoc.
                        If Communication_librairie.ajouterPiecesJointesDossierPatient(avecXML, pj, lines(0), mssIdPatient, infosPatient.nom_naissance, infosPatient.nom_utilise, infosPatient.prenom, infosPatient.DateNaissance) = False Then
                            Return False
                        End If
                    End If
                End If
            End If
        Next
        Call Log("fin traiteMessage")
        Return passageReussi
    End Function

End Module
