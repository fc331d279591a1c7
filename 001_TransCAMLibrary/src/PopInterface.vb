Imports TransCAM_Library.declare32
Imports Fisigrille
Imports System.Text

Class PopInterface

    ''' <summary>
    ''' The POP3 connection used by every method here. initialiserClientPOP must run before
    ''' pop_recevoir or PRIVE_TraiterMessagesRecus. disposeClient releases the connection and resets
    ''' the field to Nothing.
    ''' </summary>
    Dim popClient As OpenPop.Pop3.Pop3Client = Nothing


    ''' <summary>
    ''' Subject and envelope-id prefixes that mark our own messages coming back as non-delivery
    ''' notices. avisDeNonRemise compares them to the whole subject. PRIVE_TraiterMessagesRecus
    ''' tests them with StartsWith on ORIGINAL-ENVELOPE-ID and with Contains on the subject.
    ''' </summary>
    Private Const FISISV_PREFIXE_MESSAGES As String = "SV140700/"
    Private Const FISISV_PREFIXE_MESSAGES_DRE As String = "DR140700/"
    ''' <summary>
    ''' This path is relative, so it resolves against the process's current directory when the
    ''' GenererETx option is read.
    ''' </summary>
    Private Const fisisv32IniLoc As String = "fisisv32.ini"

    ''' <summary>
    ''' A second call does nothing, because the field is cleared after Dispose.
    ''' </summary>
    Public Sub disposeClient()
        If popClient IsNot Nothing Then
            popClient.Dispose()
            popClient = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Connects with 60000 ms timeouts on both sides and checks the server certificate through
    ''' SMTPUtil.ValidateServerCertificate, then logs in. Whatever client the field held before is
    ''' replaced.
    ''' </summary>
    Public Sub initialiserClientPOP(ByVal popServeur As String, ByVal port As Integer, ByVal useSsl As Boolean, ByVal username As String, ByVal password As String)
        popClient = New OpenPop.Pop3.Pop3Client
        popClient.Connect(popServeur, port, useSsl, 60000, 60000, AddressOf SMTPUtil.ValidateServerCertificate)
        popClient.Authenticate(username, password)
    End Sub

    ''' <summary>
    ''' Walks the mailbox in server order, starting at 1 as POP3 numbers do. A message is marked for
    ''' deletion only when processing produced at least one file; a message that yields 0 stays on
    ''' the server and is seen again on the next run. The result is 0 in every case.
    ''' </summary>
    Public Function pop_recevoir(ByVal BALpath As String, ByVal BALpathErr As String, ByVal subject As String) As Integer
        'Fonction pour lire le contenu de la boite au lettre

        'Récupère le nombre de message à lire
        Dim popNombreMessage As Integer = popClient.GetMessageCount()

        'Lit un par un les messages reçus et les envoi au traitement
        Dim i As Integer
        For i = 1 To popNombreMessage
            Dim nbreTraite As Integer = PRIVE_TraiterMessagesRecus(i, BALpath, BALpathErr, subject)
            If nbreTraite > 0 Then
                ' POP3 only marks the message here. The numbers of the other messages do not
                ' change during the session, so the loop index still points at the right messages.
                popClient.DeleteMessage(i)
            End If
        Next

        pop_recevoir = 0
    End Function

    ''' <summary>
    ''' The first matching type prefix picks a file prefix and sends the file to either the input or
    ''' the error directory. The method then returns the first path that does not exist yet. It
    ''' tries path &amp; prefix &amp; pFileName, then the same with a counter from 00001 to 99999
    ''' appended. Example: type "RSP…", pInPath "in\", empty name gives "in\RSP00001", or
    ''' "in\RSP00002" if that exists. Parts are joined directly, so the directories must end with a
    ''' separator.
    ''' </summary>
    Public Function PRIVE_GetNewFileName(ByVal pcnttype As String, ByVal pInPath As String, ByVal pErrPath As String, ByVal pFileName As String) As String

        Dim FilePrefix As String
        Dim lPath As String

        PRIVE_GetNewFileName = ""
        ' Left returns the whole string when it is shorter than the requested length, so a short
        ' type simply fails each test. A Nothing type gives "" and ends in the Else branch.
        If Left(pcnttype, 3) = "ARL" Then
            FilePrefix = "ARL"
            lPath = pInPath
        ElseIf Left(pcnttype, 2) = "RR" Then
            FilePrefix = "RR"
            lPath = pInPath
        ElseIf Left(pcnttype, 3) = "ART" Then
            FilePrefix = "ART"
            lPath = pInPath
        ElseIf Left(pcnttype, 3) = "RSP" Then
            FilePrefix = "RSP"
            lPath = pInPath
        ElseIf Left(pcnttype, 3) = "REM" Then
            FilePrefix = "REM"
            lPath = pErrPath
        ElseIf Left(pcnttype, 18) = "SERVICE/REJET_SMTP" Then
            FilePrefix = "MES"
            lPath = pErrPath
        ElseIf Left(pcnttype, 21) = "SERVICE/REJET_FICHIER" Then
            FilePrefix = "FIC"
            lPath = pErrPath
        ElseIf Left(pcnttype, 19) = "SERVICE/REJET_VIRUS" Then
            FilePrefix = "VIR"
            lPath = pErrPath
        ElseIf Left(pcnttype, 18) = "SERVICE/OPPV_LISTE" Then
            FilePrefix = "OPP"
            lPath = pErrPath
        ElseIf Left(pcnttype, 21) = "SERVICE/AR_PROVISOIRE" Then
            FilePrefix = "ARP"
            lPath = pErrPath
        ElseIf Left(pcnttype, 21) = "SERVICE/FICHIER_NORME" Then
            FilePrefix = "CNV"
            lPath = pInPath
        Else
            FilePrefix = "XXX"
            lPath = pErrPath
        End If

        ' The counter-free name is tried only when a name is given. With an empty name, every
        ' result carries a counter.
        If pFileName.Length > 0 Then
            PRIVE_GetNewFileName = lPath & FilePrefix & pFileName
            If Not System.IO.File.Exists(PRIVE_GetNewFileName) Then
                Return PRIVE_GetNewFileName
            End If
        End If

        For j As Integer = 1 To 99999
            PRIVE_GetNewFileName = lPath & FilePrefix
            If pFileName IsNot Nothing Then
                PRIVE_GetNewFileName += pFileName
            End If
            PRIVE_GetNewFileName += Convert.ToString(j).PadLeft(5, "0"c)
            If Not System.IO.File.Exists(PRIVE_GetNewFileName) Then
                Return PRIVE_GetNewFileName
            End If
        Next j

        ' This line is reached only when all 99999 candidates exist. It returns the last one,
        ' which already exists, so the caller's FileMode.Create overwrites it.
        Return PRIVE_GetNewFileName

    End Function

    ''' <summary>
    ''' Gives the number of leading bytes that make up the raw header. Example: "To: x\n\nbody" has
    ''' LF at index 5 and LF at 6, so it returns 6 and the caller writes "To: x\n". With CRLF line
    ''' ends it returns the index of the CR in the blank line, so that CR is also written. With no
    ''' blank line, the last byte is left out.
    ''' </summary>
    Private Shared Function FindHeaderEndPosition(ByVal messageContent As Byte()) As Integer
        If messageContent Is Nothing Then
            Throw New ArgumentNullException("messageContent")
        End If

        For i = 0 To messageContent.Length - 1
            If messageContent(i) = CByte(Asc(vbLf)) And i + 1 < messageContent.Length Then
                If messageContent(i + 1) = CByte(Asc(vbLf)) Then
                    'Found LF LF
                    Return i + 1
                End If

                If messageContent(i + 1) = CByte(Asc(vbCr)) And i + 2 < messageContent.Length AndAlso messageContent(i + 2) = CByte(Asc(vbLf)) Then
                    'Found LF CR LF
                    Return i + 2
                End If
            End If
        Next

        'No end of header found - return end of message
        Return messageContent.Length - 1
    End Function

    ''' <summary>
    ''' True for a delivery status report that has REPORTING-MTA, ACTION "FAILED" and
    ''' ORIGINAL-ENVELOPE-ID. It is also true when the subject equals one of the two prefixes
    ''' exactly and the Content-Description is FSE or DRE. A subject that only starts with a prefix
    ''' does not count here.
    ''' </summary>
    Public Function avisDeNonRemise(ByVal header As OpenPop.Mime.Header.MessageHeader) As Boolean
        Dim contientPrefixeConnu As Boolean = False
        Select Case header.Subject
            Case FISISV_PREFIXE_MESSAGES, FISISV_PREFIXE_MESSAGES_DRE
                contientPrefixeConnu = True
            Case Else
        End Select

        Dim mTypeAttachementFse As Boolean = False
        Select Case header.ContentDescription
            Case "FSE", "DRE"
                mTypeAttachementFse = True
            Case Else

        End Select

        Dim action = header.UnknownHeaders("ACTION")

        If (header.UnknownHeaders("REPORTING-MTA") IsNot Nothing And (action = "FAILED" And header.UnknownHeaders("ORIGINAL-ENVELOPE-ID") IsNot Nothing)) Or (mTypeAttachementFse And contientPrefixeConnu) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Handles one message and returns how many files it wrote. That count decides in pop_recevoir
    ''' whether the message is deleted. A non-delivery report becomes an INI-style REM file in the
    ''' error directory. A subject that matches pSelectSujet or a known prefix has its recognised
    ''' attachments saved. A subject starting "RR/" becomes an RR file with reply date, time and
    ''' error details.
    ''' </summary>
    Public Function PRIVE_TraiterMessagesRecus(ByVal messageNumber As Integer, ByVal pInPath As String, ByVal pErrPath As String, ByVal pSelectSujet As String) As Integer

        Const cIniFileOptions As String = "Options"
        Const cIniFileGenererETx As String = "GenererETx"
        Const cPrefixeSujet As String = "SERVICE/FICHIER_NORME"
        Const cPrefixeFichier As String = "ETC"
        Dim lNb As Long = 0
        Dim lFileName As String = ""
        Dim lFileNameETC As String
        Dim lEmetteur As String = Nothing
        Dim lDate As String = Nothing
        Dim lType As String = Nothing
        Dim lContent As String = Nothing

        Dim header As OpenPop.Mime.Header.MessageHeader
        ' Only the headers are fetched first; the full message is downloaded only in the branches
        ' that need it. A header that cannot be parsed is logged and gives 0, so the message stays
        ' on the server.
        Try
            header = popClient.GetMessageHeaders(messageNumber)
        Catch ex As ArgumentException
            Dim exErrmsg As String
            If ex.InnerException Is Nothing Then
                exErrmsg = "format du message " & CStr(messageNumber) & " invalide" & vbCrLf & ex.Message & " " & ex.StackTrace
            Else
                exErrmsg = "format du message " & CStr(messageNumber) & " invalide" & vbCrLf & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
            End If
            interface_entree_generale_librairie.Log(exErrmsg)
            PRIVE_TraiterMessagesRecus = 0
            Exit Function
        End Try


        ' Becomes "CONV" plus pSelectSujet without its first two characters, for example "XY/ABC"
        ' gives "CONV/ABC". Right throws when the length is negative, so pSelectSujet needs at
        ' least two characters.
        Dim lLocalEns As String = "CONV"
        lLocalEns = lLocalEns & Right(pSelectSujet, pSelectSujet.Length - 2)

        Dim originalId As String = header.UnknownHeaders("ORIGINAL-ENVELOPE-ID")
        ' An envelope id that does not start with one of our prefixes is dropped. The report
        ' branch then falls back to the subject.
        If originalId IsNot Nothing AndAlso Not (originalId.StartsWith(FISISV_PREFIXE_MESSAGES, StringComparison.Ordinal) Or originalId.StartsWith(FISISV_PREFIXE_MESSAGES_DRE, StringComparison.Ordinal)) Then
            originalId = Nothing
        End If

        Dim subject As String = header.Subject
        Dim contentDescription As String = header.ContentDescription
        Dim action = header.UnknownHeaders("ACTION")
        Dim reportingMTA = header.UnknownHeaders("REPORTING-MTA")

        ' The REM path is only a reserved name; WritePrivateProfileString creates the file. When
        ' neither a kept envelope id nor a prefix in the subject exists, nothing is written and 0
        ' is returned.
        If (avisDeNonRemise(header)) Then
            lFileName = PRIVE_GetNewFileName("REM", pErrPath, pErrPath, "")
            If originalId IsNot Nothing Then
                WritePrivateProfileString("Report", "MsgEnvID", originalId, lFileName)
                WritePrivateProfileString("Notif1", "Action", "failed", lFileName)
                lNb = lNb + 1
            ElseIf subject.Contains(FISISV_PREFIXE_MESSAGES) Then
                WritePrivateProfileString("Report", "MsgEnvID", subject, lFileName)
                WritePrivateProfileString("Notif1", "Action", "failed", lFileName)
                lNb = lNb + 1
            End If
        Else
            If (subject Is Nothing) Then Return 0
            Dim sameSubject As Boolean = False
            ' Compares the subject with pSelectSujet, ignoring the first two characters of each,
            ' over pSelectSujet's length minus two. Example: "SV/LOT" against "RS/LOT123" compares
            ' "/LOT" with "/LOT" and matches.
            If subject.Length >= 2 AndAlso subject.Length >= pSelectSujet.Length Then
                sameSubject = (subject.Substring(2, pSelectSujet.Length - 2) = pSelectSujet.Substring(2, pSelectSujet.Length - 2))
            End If
            If sameSubject = True Or Left(subject, 4) = "AR_P" Or Left(subject, lLocalEns.Length) = lLocalEns Or Left(subject, 4) = "SV//" Or Left(subject, 4) = "ART/" Then
                Dim message As OpenPop.Mime.Message = popClient.GetMessage(messageNumber)
                ' extraction des pieces jointes et enregistrement

                Dim attachments As System.Collections.Generic.List(Of OpenPop.Mime.MessagePart) = message.FindAllAttachments()
                For j As Integer = 0 To attachments.Count - 1
                    Dim lAttachmentType As String = attachments(j).ContentDescription
                    ' Only ARL, RSP, ART and SERVICE attachments are saved and counted; other
                    ' attachments are skipped.
                    If Left(lAttachmentType, 3) = "ARL" Or Left(lAttachmentType, 3) = "RSP" Or Left(lAttachmentType, 3) = "ART" Or Left(lAttachmentType, 7) = "SERVICE" Then
                        Dim lNomPieceJointe As String = attachments(j).FileName
                        If lNomPieceJointe.Length > 0 Then
                            ' GetFileName removes any directory part, so a named attachment lands
                            ' directly in pInPath. A named file is opened with FileMode.Create and
                            ' overwrites an existing file of the same name; generated names never
                            ' overwrite.
                            lNomPieceJointe = System.IO.Path.GetFileName(lNomPieceJointe)
                        End If
                        If lNomPieceJointe.Length = 0 Or lNomPieceJointe = "(no name)" Or lNomPieceJointe = "." Or lNomPieceJointe = ".." Then
                            lFileName = PRIVE_GetNewFileName(lAttachmentType, pInPath, pErrPath, "")
                        Else
                            lFileName = pInPath
                            lFileName = lFileName & lNomPieceJointe
                        End If

                        Dim ecrit As Byte()
                        ecrit = attachments(j).Body
                        Dim MyFile As System.IO.FileStream
                        MyFile = System.IO.File.Open(lFileName, IO.FileMode.Create)
                        MyFile.Write(ecrit, 0, ecrit.Length)
                        MyFile.Close()

                        'Si le fichier est compressé => Décompression du fichier
                        If lAttachmentType.Substring(lAttachmentType.Length - 2, 2) = "/Z" Then
                            'Décompression du fichier
                            Fisisv32.FISISV_ZLIB_Decompresser_GZIP(lFileName)
                        End If
                        'Extraction de l'entete pour les fichiers contenant des PJ et des ETX
                        'Si on se connecte à un serveur frurs, on crée le fichier ETA et ETR conetenant l'entête CAM
                        'Dans le cas des PJ, l'entete CAM doit être extrait pour pouvoir récupérer le subject (num lot ou cle client ...)
                        If Left(lAttachmentType, 3) = "ARL" Or Left(lAttachmentType, 3) = "RSP" Then
                            ' The default is -1, and a nonzero value converts to True, so a
                            ' missing option counts as enabled. Only an explicit 0 turns the
                            ' ETA/ETR files off.
                            If GetPrivateProfileint(cIniFileOptions, cIniFileGenererETx, -1, fisisv32IniLoc) Then
                                'On récupére le nom du fichier de PJ
                                lFileNameETC = lFileName
                                Dim etx As String = ""
                                If Left(lAttachmentType, 3) = "ARL" Then
                                    etx &= "ETA"
                                Else
                                    etx &= "ETR"
                                End If
                                ' Builds the companion name by overwriting the three characters
                                ' just after pInPath, for example "in\ARL00003" becomes
                                ' "in\ETA00003" and "in\report.txt" becomes "in\ETAort.txt". This
                                ' relies on lFileName starting with pInPath, which holds for ARL
                                ' and RSP in both naming branches.
                                Dim arr = lFileNameETC.ToCharArray()
                                Array.Copy(etx.ToCharArray(), 0, arr, pInPath.Length, 3)

                                'Récupération de l'entete dans le mail
                                Dim toWrite As Integer = FindHeaderEndPosition(message.RawMessage)
                                'On écrit l'entete dans le fichier ETX
                                Dim MyFileETx As System.IO.FileStream
                                MyFileETx = System.IO.File.Open(New String(arr), IO.FileMode.Create)
                                MyFileETx.Write(message.RawMessage, 0, toWrite)
                                MyFileETx.Close()
                            End If
                        ElseIf Left(lAttachmentType, cPrefixeSujet.Length) = cPrefixeSujet Then
                            'convertion du fichier ETC pour qu'il soit lisible par l'application
                            lFileNameETC = lFileName
                            Dim arr = lFileNameETC.ToCharArray()
                            ' Same three-character swap as above, with ETC. The TransCAM keys
                            ' below go to lFileNameETC, which is still the saved attachment's
                            ' path. The new ETC stream receives the "[Message]" line and the raw
                            ' header.
                            Array.Copy(cPrefixeFichier.ToCharArray(), 0, arr, pInPath.Length, 3)

                            'On écrit le nouveau fichier ETC dans le répertoire d'entrée
                            Dim MyFileETc As System.IO.FileStream
                            MyFileETc = System.IO.File.Open(New String(arr), IO.FileMode.Create)
                            Try

                            'On rajoute dans le fichier les infos contenu dans le mail
                            WritePrivateProfileString("TransCAM", "Emetteur", lEmetteur, lFileNameETC)
                            WritePrivateProfileString("TransCAM", "Sujet", subject, lFileNameETC)
                            WritePrivateProfileString("TransCAM", "Date", lDate, lFileNameETC)
                            WritePrivateProfileString("TransCAM", "Type", lType, lFileNameETC)
                            WritePrivateProfileString("TransCAM", "Contenu", lContent, lFileNameETC)
                            Dim disposition As String = attachments(j).ContentDisposition.ToString()
                            WritePrivateProfileString("TransCAM", "Disposition", disposition, lFileNameETC)

                            Dim etcHeader As String = vbCrLf + "[Message]" + vbCrLf
                            Dim etcHeaderBytes() As Byte = System.Text.Encoding.ASCII.GetBytes(etcHeader)
                            MyFileETc.Write(etcHeaderBytes, 0, etcHeaderBytes.Length)

                            Dim toWrite As Integer = FindHeaderEndPosition(message.RawMessage)
                            MyFileETc.Write(message.RawMessage, 0, toWrite)
                            Finally
                                MyFileETc.Close()
                            End Try

                        ElseIf Left(lAttachmentType, 7) = "SERVICE" Then
                            ' The first In-Reply-To id is stored in the saved attachment as an INI
                            ' key, so whatever reacts to the file can link it to the original
                            ' request.
                            If header.InReplyTo.Count > 0 Then
                                'Ecriture de l'inreplyto pour permettre le déclanchement des services MCS lors de l'arrivée d'un fichier dans le répertoire
                                WritePrivateProfileString("TransCAM", "InReplyTo", header.InReplyTo(0), lFileName)
                            End If
                        End If

                        ' One message can yield several files, one per saved attachment.
                        lNb = lNb + 1

                    End If
                Next

            ElseIf subject.Length > 2 Then
                'recuperation de la date du message ARL dans le sujet 
                Dim lcSujet As String
                'Carte vitale, demande sef => ajout de RR dans le sujet
                lcSujet = "RR/"
                ' Built from the subject itself, so the test below only checks whether the subject
                ' starts with "RR/". A three-character subject gives "RR/" plus "".
                lcSujet = lcSujet & subject.Substring(3, subject.Length - 3)
                If Left(subject, lcSujet.Length) = lcSujet Then
                    Dim lTime As String
                    lFileName = PRIVE_GetNewFileName("RR", pInPath, pErrPath, "")
                    Dim lcnttype As String = ""

                    If header.InReplyTo.Count > 0 Then lcnttype = header.InReplyTo(0)

                    If lcnttype.Length > 0 Then
                        WritePrivateProfileString("TransCAM", "InReplyTo", lcnttype, lFileName)
                    End If

                    If subject.Length > 0 Then
                        'SuiVit sujet RR/01  20090604145829427504260106
                        'CartVit sujet RR/01  20090611163219427504260101
                        Dim lidx As Integer = subject.Substring(3, subject.Length - 3).IndexOfAny(New Char() {"/"c, "\"c})
                        If lidx > 0 Then
                            ' lidx must be positive, so at least one character lies between "RR/"
                            ' and the next separator. lSeq is the text after that separator. Its
                            ' characters YYYYMMDDhhmmss become DateARL "DD/MM/YYYY" and HeureARL
                            ' "hh:mm:ss". lSeq therefore needs at least 14 characters.
                            Dim lSeq As String = subject.Substring(3 + lidx + 1, subject.Length - 3 - lidx - 1)
                            lDate = lSeq.Substring(6, 2) & "/" & lSeq.Substring(4, 2) & "/" & lSeq.Substring(0, 4)
                            WritePrivateProfileString("TransCAM", "DateARL", lDate, lFileName)
                            lTime = lSeq.Substring(8, 2) & ":" & lSeq.Substring(10, 2) & ":" & lSeq.Substring(12, 2)
                            WritePrivateProfileString("TransCAM", "HeureARL", lTime, lFileName)
                        End If
                    End If

                    If header.ContentDescription IsNot Nothing AndAlso header.ContentDescription.Length > 0 Then
                        If Left(header.ContentDescription, 7) = "SERVICE" Then
                            ' Downloads the full message only for SERVICE replies. The text after
                            ' the last / or \ in the subject becomes the Erreur key. Then
                            ' everything in the first attachment from "[DIAG]" onward is appended
                            ' as raw bytes after the INI content. This needs at least one
                            ' attachment.
                            Dim CacheMessage As OpenPop.Mime.Message = popClient.GetMessage(messageNumber)
                            Dim attachmentsCache = CacheMessage.FindAllAttachments()
                            Dim findIndex = Encoding.ASCII.GetString(attachmentsCache(0).Body).IndexOf("[DIAG]")
                            Dim foundIndex = subject.LastIndexOfAny(New Char() {"/"c, "\"c})
                            WritePrivateProfileString("TransCAM", "Erreur", subject.Substring(foundIndex + 1, subject.Length - foundIndex - 1), lFileName)
                            Dim FICHIERERREUR As System.IO.FileStream
                            FICHIERERREUR = System.IO.File.Open(lFileName, IO.FileMode.Append)
                            If findIndex >= 0 Then FICHIERERREUR.Write(attachmentsCache(0).Body, findIndex, attachmentsCache(0).Body.Length - findIndex)
                            FICHIERERREUR.Close()
                        End If
                    End If

                    lNb = lNb + 1

                End If
            End If

        End If

        ' lNb is a Long only locally; callers receive it as an Integer.
        Return CInt(lNb)
    End Function

End Class
