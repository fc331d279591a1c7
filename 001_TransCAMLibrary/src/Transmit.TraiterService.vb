' Processes service messages that arrive in the mailbox about batches already sent, and manages
' the files, recipient types and states of those batches. TransTraiterUnService_BALerr reads the
' reply reference and rejection code from the message file. It finds the matching rows in
' ENVOI_LOT and changes each batch's state, calling TransRecupTypeLot, TransRefuserFSELot and
' TransGenererErreurTraitement on the way. GetBALFile picks the next free six-digit file name in
' an outgoing mailbox folder, checking both the disk and ENVOI_LOT. The other functions are
' lookups that return a fixed fallback when no row is found: "E", 0, "ERREUR" or ETATLOT_INCONNU.
' Most of them read the shared accesbd32 databases, while RecupEtatLot takes its database as a
' parameter.
Imports DAO
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility

Partial Module Transmit

    ''' <summary>
    ''' Handles one service message file. The file's first three letters (MES, FIC, ARP or VIR) and
    ''' its DIAG/CODE_REJET value pick at most one action, and every ENVOI_LOT row whose
    ''' ENV_RSS_SUJET equals the message's In-Reply-To gets that action. Each path that completes
    ''' returns True, including the paths that stop early, so the caller cannot tell an ignored
    ''' message from a processed one by the result.
    ''' </summary>
    Public Function TransTraiterUnService_BALerr(ByRef pCodeBal As String, ByRef pfichier As String, ByRef pCheminFichier As String, ByRef liberr As String) As Boolean
        '############################################################################
        ' fonction ::	traiter un message de service reçu dans la BAL
        '############################################################################

        Dim lRet As Integer
        ' GetPrivateProfileString fills this 100-character buffer and returns the number of
        ' characters it copied, so Left(sBuffer.Value, lRet) drops the padding after the value.
        Dim sBuffer As New VB6.FixedLengthString(100)
        Dim sInReplyTo As String
        Dim rs As Recordset
        Dim bRefuser As Boolean
        Dim bRejet As Boolean
        Dim bArlProvisoire As Boolean
        Dim bRenvoyer As Boolean
        Dim lCodeRejet As Integer
        Dim sMessage As String
        Dim sDetail As String
        Dim sTypeLot As String

        ' The default is an empty string, so a missing [TransCAM] InReplyTo key returns 0 and the
        ' message is taken as handled without touching any batch.
        lRet = declare32.GetPrivateProfileString("TransCAM", "InReplyTo", "", sBuffer.Value, 100, pCheminFichier)
        If lRet = 0 Then
            TransTraiterUnService_BALerr = True
        Else
            sInReplyTo = Left(sBuffer.Value, lRet)
            ' The reference must be exactly 49 characters long. Any other length shows a critical
            ' box and still returns True, so the file counts as processed.
            If Len(sInReplyTo) <> 49 Then
                MsgBox("ERREUR SYSTEME : Longueur d'un champ In-Reply-To d'un message de service différente de 49", MsgBoxStyle.Critical, "TransCAM")
                TransTraiterUnService_BALerr = True
            Else
                ' The default is "0", and Val turns a missing or non-numeric value into 0. For
                ' example "3005" gives 3005 and "abc" gives 0.
                lRet = declare32.GetPrivateProfileString("DIAG", "CODE_REJET", "0", sBuffer.Value, 100, pCheminFichier)
                lCodeRejet = CInt(Val(Left(sBuffer.Value, lRet)))
                ' A code of 0 ends processing for MES and FIC files. Only ARP and VIR files go on
                ' without a rejection code. For example, "MES001" with code 0 returns True and no
                ' row is changed.
                If lCodeRejet = 0 And UCase(Left(pfichier, 3)) <> "ARP" And UCase(Left(pfichier, 3)) <> "VIR" Then
                    TransTraiterUnService_BALerr = True
                Else
                    ' Apostrophes are doubled so the reference cannot break the SQL literal.
                    ' Several batches may share the same subject, and every one of them is updated
                    ' by the loop below.
                    rs = accesbd32.base_envoi.OpenRecordset("select * from ENVOI_LOT where ENV_RSS_SUJET = '" & Replace(sInReplyTo, "'", "''") & "'", dbOpenDynaset)
                    If rs.EOF Then
                        TransTraiterUnService_BALerr = True
                        rs.Close()
                        rs = Nothing
                    Else
                        ' The flags are reset before classification. Inside the loop they are
                        ' tested in a fixed order (provisional ARL, resend, refuse, reject), so
                        ' each row gets only the first action whose flag is set.
                        bRefuser = False
                        bRejet = False
                        bRenvoyer = False
                        bArlProvisoire = False

                        Select Case UCase(Left(pfichier, 3))
                            Case "MES"
                                Log("Réception d'un message de service de type MESSAGE (" & lCodeRejet & ") pour le message " & sInReplyTo)
                                ' For MESSAGE, codes 1001 to 3000 (inclusive) ask for a resend,
                                ' and codes 3001 to 3999 reject the batch. For example, 1030 is
                                ' logged and resent, 3000 is resent, and 3500 is rejected. A code
                                ' of 4000 or more sets no flag, so the rows are only re-saved.
                                If lCodeRejet > 1000 And lCodeRejet <= 3000 Then
                                    Select Case lCodeRejet
                                        Case 1010
                                            Log("Le message reçu ne comporte aucune pièce jointe, pour le message " & sInReplyTo)
                                        Case 1030
                                            Log("Le message reçu comporte plus d'une pièce jointe, pour le message " & sInReplyTo)
                                        Case 1050
                                            Log("Champ 'Subject' de l'entête du message SMTP non conforme, pour le message " & sInReplyTo)
                                        Case 1060
                                            Log("Champ 'content-description' de l'entête du message SMTP non conforme, pour le message " & sInReplyTo)
                                    End Select
                                    ' Code 1070 lies inside the resend range but is the one code
                                    ' there that does not trigger a resend.
                                    If lCodeRejet <> 1070 Then
                                        bRenvoyer = True
                                    End If
                                End If
                                If lCodeRejet > 3000 And lCodeRejet < 4000 Then
                                    bRejet = True
                                End If

                            Case "FIC"
                                Log("Réception d'un message de service de type FICHIER (" & lCodeRejet & ") pour le message " & sInReplyTo)
                                ' For FICHIER, the upper bound is exclusive here, and the reject
                                ' test starts above 3000. A code of exactly 3000 therefore sets no
                                ' flag for this type, while it does trigger a resend for MESSAGE.
                                If lCodeRejet > 1000 And lCodeRejet < 3000 Then
                                    Select Case lCodeRejet
                                        Case 1031
                                            Log("la pièce jointe n'a pas pu être décompressée, pour le message " & sInReplyTo)
                                        Case 1033
                                            Log("La pièce jointe compressée contient plus d'un fichier, pour le message " & sInReplyTo)
                                    End Select
                                    If lCodeRejet <> 1070 Then
                                        bRenvoyer = True
                                    End If
                                End If
                                If lCodeRejet > 3000 And lCodeRejet < 4000 Then
                                    bRejet = True
                                End If
                                ' The codes from 4005 to 5004 are only written to the log. None of
                                ' them sets a flag, so the matching batches keep their state.
                                Select Case lCodeRejet
                                    Case 4005
                                        Log("La pièce jointe n'a pas pu être déchiffrée, pour le message " & sInReplyTo)
                                    Case 4015
                                        Log("Le rapport de réclamation est correct et a bien été transmis. La pièce jointe a été chiffrée avec un certificat obsolète (il existe un certificat plus récent à utiliser), pour le message " & sInReplyTo)
                                    Case 4025
                                        Log("Fichier transmis non chiffré, pour le message " & sInReplyTo)
                                    Case 5000
                                        Log("La taille du rapport de réclamation transmis est trop grande, pour le message " & sInReplyTo)
                                    Case 5001
                                        Log("Le rapport de réclamation transmis n'est pas au format XML, pour le message " & sInReplyTo)
                                    Case 5002
                                        Log("Le format du rapport de réclamation transmis n'est pas conforme aux schémas XML (XSD) acceptés, pour le message " & sInReplyTo)
                                    Case 5003
                                        Log("Le service CESI n'est pas ouvert pour la spécialité du PS émetteur, pour le message " & sInReplyTo)
                                    Case 5004
                                        Log("Le rapport de réclamation n'a pas pu être converti au format PDF, pour le message " & sInReplyTo)
                                End Select

                            Case "ARP"
                                Log("Réception d'un message de service de type AR_PROVISOIRE pour le message " & sInReplyTo)
                                ' A provisional acknowledgement needs no rejection code. That is
                                ' why ARP files pass the code-0 test above.
                                bArlProvisoire = True

                            Case "VIR"
                                Log("Réception d'un message de service de type VIRUS pour le message " & sInReplyTo)
                                bRejet = True
                                ' A VIRUS message also writes ATTENTION_VIRUS=1 into the [RSS]
                                ' section of the file named by
                                ' structures_publiques_librairie.tcecini, besides rejecting the
                                ' batch.
                                lRet = declare32.WritePrivateProfileString("RSS", "ATTENTION_VIRUS", "1", structures_publiques_librairie.tcecini)
                        End Select

                        ' Every matching row is put in edit mode and saved, even when no flag is
                        ' set and no field changes.
                        Do While Not rs.EOF
                            rs.Edit()
                            If bArlProvisoire Then
                                ' ENV_CODE serves as the lot number in stockage_DES. A lot with no
                                ' stored invoice comes back as "E".
                                sTypeLot = TransRecupTypeLot(rs.Fields("env_code").Value)
                                ' The provisional ARL is recorded only for lots of type E or S, or
                                ' when ENV_ARL_NO_LOT is 0. For example, a lot whose first invoice
                                ' has type "X" and whose ENV_ARL_NO_LOT is 12 is left unchanged.
                                If (sTypeLot = "E" Or sTypeLot = "S") Or rs.Fields("ENV_ARL_NO_LOT").Value = 0 Then
                                    sMessage = "Un ARL provisoire a été reçu pour ce lot. Il recevra un ARL définitif lorsqu'il sera traité."
                                    sDetail = "Appuyez sur le bouton 'Détail' si vous désirez plus d'informations sur ce message de service de type 'AR_PROVISOIRE'."
                                    TransGenererErreurTraitement(0, rs.Fields("ENV_CODE").Value, sMessage, sDetail, pCodeBal, pfichier, pCheminFichier, sInReplyTo, "ES", "")
                                    rs.Fields("ENV_ARL_PROV").Value = True
                                    rs.Fields("ENV_DATE_ARL_PROV").Value = Now
                                End If
                            ElseIf bRenvoyer Then
                                ' Resend case. Once the transmission count reaches iNbMaxTransLot,
                                ' the lot goes to manual handling and its invoices are marked
                                ' refused. For example, with a limit of 3, a lot with NB_TRANS 3
                                ' goes to manual handling. Below the limit, only a lot not yet
                                ' accepted returns to ETATLOT_AENVOYER to be sent again.
                                If NullDonneZero(rs.Fields("NB_TRANS")) >= iNbMaxTransLot Then
                                    rs.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT
                                    sMessage = liberr & " Vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
                                    TransGenererErreurTraitement(0, rs.Fields("ENV_CODE").Value, "Ce lot a reçu un message de service après " & NullDonneZero(rs.Fields("NB_TRANS")) & " transmissions.", sMessage, pCodeBal, pfichier, pCheminFichier, "", "", "")
                                    TransRefuserFSELot(rs.Fields("ENV_CODE").Value)
                                ElseIf rs.Fields("ENV_ACCEPTE").Value = False Then
                                    rs.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_AENVOYER
                                End If
                            ElseIf bRefuser Then
                                rs.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT
                                sMessage = liberr & " Vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
                                TransGenererErreurTraitement(0, rs.Fields("ENV_CODE").Value, "Ce lot a reçu un message de service après " & NullDonneZero(rs.Fields("NB_TRANS")) & " transmissions.", sMessage, pCodeBal, pfichier, pCheminFichier, "", "", "")
                                TransRefuserFSELot(rs.Fields("ENV_CODE").Value)
                            ElseIf bRejet Then
                                ' Reject case. It uses the same limit as the resend case. Below
                                ' the limit, the lot is closed as having received an ARL with code
                                ' 0 and not accepted, so it must be rebuilt rather than sent
                                ' again.
                                If NullDonneZero(rs.Fields("NB_TRANS")) >= iNbMaxTransLot Then
                                    rs.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT
                                    sMessage = liberr & " Vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
                                    TransGenererErreurTraitement(0, rs.Fields("ENV_CODE").Value, "Ce lot a reçu un message de service après " & NullDonneZero(rs.Fields("NB_TRANS")) & " transmissions.", sMessage, pCodeBal, pfichier, pCheminFichier, "", "", "")
                                    TransRefuserFSELot(rs.Fields("ENV_CODE").Value)
                                Else
                                    sMessage = liberr & " Vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
                                    TransGenererErreurTraitement(0, rs.Fields("ENV_CODE").Value, "Ce lot a reçu un message de service, il doit être reconstitué et réenvoyé.", sMessage, pCodeBal, pfichier, pCheminFichier, "", "", "")
                                    TransRefuserFSELot(rs.Fields("ENV_CODE").Value)
                                    rs.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU
                                    ' ENV_DATE_ARL stores only the date (Today), while
                                    ' ENV_DATE_RECEPT_ARL keeps the full time of reception (Now).
                                    rs.Fields("ENV_DATE_ARL").Value = Today
                                    rs.Fields("ENV_DATE_RECEPT_ARL").Value = Now
                                    rs.Fields("ENV_CODE_ARL").Value = 0
                                    rs.Fields("ENV_ACCEPTE").Value = False
                                    TransRefuserFSELot(rs.Fields("ENV_CODE").Value)
                                End If
                            End If
                            ' Update must follow Edit on each row before MoveNext, otherwise the
                            ' field changes made above are lost.
                            rs.Update()
                            rs.MoveNext()
                        Loop

                        rs.Close()
                        rs = Nothing
                        TransTraiterUnService_BALerr = True
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Marks every stored invoice of lot NoLot as having received an ARL, refused and dated now. It
    ''' is called once per affected batch by the service-message handler.
    ''' </summary>
    Public Sub TransRefuserFSELot(ByVal NoLot As Integer)
        Dim rs As Recordset

        ' Runtime errors are skipped statement by statement, so a failure here never reaches the
        ' caller.
        On Error Resume Next

        ' NoLot is an integer, so it is joined into the SQL without quotes.
        rs = accesbd32.base_envoi.OpenRecordset("select * from Stockage_DES where SDES_NO_LOT = " & NoLot, dbOpenDynaset)
        Do While Not rs.EOF
            rs.Edit()
            rs.Fields("SDES_ARL").Value = True
            rs.Fields("SDES_DATE_ARL").Value = Now
            rs.Fields("SDES_ACCEPTEE").Value = False
            rs.Update()
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Builds the pattern of "noname" files in the Windows temporary folder, for example "C:\Temp"
    ''' becomes "C:\Temp\noname*.*". Any error jumps to the end without a message.
    ''' </summary>
    Public Sub TransKillTempNoname()
        Dim StrTempDir As String

        On Error GoTo TransKillTempNoname_err

        StrTempDir = GetWindowsTempDir()
        ' Appends the separator only when it is missing, so the path never gets a doubled
        ' backslash.
        If Right$(StrTempDir, 1) <> "\" Then StrTempDir = StrTempDir & "\"
        StrTempDir = StrTempDir & "noname*.*"

TransKillTempNoname_end:

        Exit Sub

' Errors are silently ignored and the routine simply exits through the end label.
TransKillTempNoname_err:
        'PLUS DE MESSAGE !
        Resume TransKillTempNoname_end
    End Sub
    ''' <summary>
    ''' Returns the lowest free name from 000001 to 999999 for pBALpath, without the folder. A
    ''' number is free only when no file of that name exists on disk and no ENVOI_LOT row has that
    ''' ENV_BAL and ENV_FICHIER.
    ''' </summary>
    Public Function GetBALFile(ByRef pBALpath As String, ByRef lCodeRegime As Integer, ByRef pFamillePS As Object) As String
        '-----------------------------------------------------------------------
        '$Procedure GetBALFile
        '##Descriptif          : Créer un nouveau nom de fichier dans une BAL
        '##Date de création   : 07/01/2000
        '-----------------------------------------------------------------------
        '##Historique
        '##Version   03226   |   13/03/2003  | Nouveau format ANOR
        '##Modif                               des noms de fichier
        '-----------------------------------------------------------------------
        '##Version   03226   |   06/11/2003  | Suite au passage
        '##Modif                               de DIAMANT en v5,
        '                                      remplacement de la
        '                                      vue vueBAL3 par
        '                                      la table envoi_lot
        '-----------------------------------------------------------------------

        Dim i As Integer
        Dim NoFichier As String
        Dim sFichierBal As String
        Dim rs As Recordset
        Dim sPrefixeFichier As String
        Dim bErreurLogguee As Boolean

        ' The prefix stays empty, so names are bare six-digit numbers. For example, i = 42 gives
        ' "000042".
        sPrefixeFichier = ""
        i = 1
        Do
            ' The disk path is built with or without a trailing backslash, but the SQL below
            ' compares ENV_BAL with pBALpath exactly as it was passed. Rows must therefore be
            ' stored in the same form as the caller's path.
            If Right$(pBALpath, 1) <> "\" Then
                sFichierBal = pBALpath & "\" & sPrefixeFichier & VB6.Format(i, "000000")
            Else
                sFichierBal = pBALpath & sPrefixeFichier & VB6.Format(i, "000000")
            End If

            ' Dir returns an empty string when no file matches, so only missing files are checked
            ' against the database.
            If Dir(sFichierBal, FileAttribute.Normal) = "" Then

                'Si le fichier n'a pas été trouvé sur le disque, il ne doit pas
                'être encore présent dans la table 'Envoi_lot'. Si ça arrivait
                'c'est que quelqu'un aurait supprimé manuellement un fichier dans
                'le répertoire FSE sans faire de purge classique.
                rs = accesbd32.base_envoi.OpenRecordset("SELECT ENV_CODE From ENVOI_LOT WHERE ENV_BAL='" & Replace(pBALpath, "'", "''") & _
                                                "' AND ENV_FICHIER='" & sPrefixeFichier & VB6.Format(i, "000000") & "'", dbOpenDynaset)
                ' Both checks must pass. A number whose file is gone but whose row remains is
                ' skipped, and the search goes on with the next number.
                If rs.EOF Then
                    NoFichier = sPrefixeFichier & VB6.Format(i, "000000")
                    rs.Close()
                    rs = Nothing
                    Exit Do
                Else
                    'UPDATE 13/07/2007 Si l'enregistrement existe quand même dans
                    'la table envoi_lot, on log. Si on est ici c'est qu'il y a un souci de purge
                    'ou quelqu'un a supprimé manuellement un fichier du répertoire FSE :
                    'on logge donc
                    If bErreurLogguee = False Then
                        Log("ERREUR GRAVE     : Le fichier " & sFichierBal & " est référencé dans la base de données TransCAM (table ENVOI_LOT) et n'existe plus sur le disque.")
                        Log("                   Une purge ne s'est pas terminée correctement ou des fichiers ont été supprimés manuellement.")
                        Log("                   De graves dysfonctionnements de la télétransmission sont à prévoir.")

                        bErreurLogguee = True
                    End If
                    rs.Close()
                    rs = Nothing
                End If
            End If

            ' This line is reached both when the file exists and when an orphan row exists, so the
            ' search moves on to the next number in either case.
            i = i + 1

        Loop While i <= 999999

        'S'il n'y a pas de fichier recevable (car déjà existant), génèration d'une erreur volontaire
        If i > 999999 Then
            ' i is 1000000 only when all 999999 names are taken. The box warns the user, and the
            ' exception then stops the caller, which must handle it.
            MsgBox("Votre boite aux lettres de départ contient trop de fichiers : vous ne pouvez plus télétransmettre. " &
                   "Vous devez impérativement lancer une purge des lots et accusés de réception acceptés en utilisant le choix de menu " &
                   "'Paramètres' / 'Purges'.", MsgBoxStyle.OkOnly, Nothing)
            Throw New Exception("Votre boite aux lettres de départ contient trop de fichiers")
        End If

        ' NoFichier is set only on the Exit Do path, where a free name was found.
        GetBALFile = NoFichier

    End Function


    ''' <summary>
    ''' Codes of the mailbox's destinations that are not a two-digit insurance regime read from a
    ''' card (funds, regional offices, overseas, other exchanges). None has a recipient type of its
    ''' own except the front-office invoice (FE); the regimes are looked up in TYPEDEST.
    ''' </summary>
    Private Const clRegimeCPAM As Integer = 100
    Private Const clRegimeCRAMAlsace As Integer = 101
    Private Const clRegimeCRAMPicardie As Integer = 102
    Private Const clRegimeCRAMMartinique As Integer = 103
    Private Const clRegimeCPAMTOMNord As Integer = 104
    Private Const clRegimeCPAMTOMSud As Integer = 105
    Private Const clRegimeMSATOMNord As Integer = 106
    Private Const clRegimeMSATOMSud As Integer = 107
    Private Const clRegimeRSITOMNord As Integer = 108
    Private Const clRegimeRSITOMSud As Integer = 109
    Private Const clRegimeCNRACL As Integer = 110
    Private Const clRegimeETUDIANTMUTUELLE As Integer = 111
    Private Const clRegimeETUDIANTSS As Integer = 112
    Private Const clRegimePRESTBULLETIN1 As Integer = 113
    Private Const clRegimePRESTBULLETIN2 As Integer = 114
    Private Const clRegimeFACTUREFRONT As Integer = 115
    Private Const clRegimeETABPAIEMENTDIRECT As Integer = 116
    Private Const clRegimePHARMASSURWEB As Integer = 117
    Private Const clRegimePHARMASSURPALM As Integer = 118
    Private Const clRegimeSCORVITAL As Integer = 119
    Private Const clRegimeEBP As Integer = 120
    Private Const clRegimeTEMSPyth As Integer = 121
    Private Const clRegimeTEMSDMX As Integer = 122
    Private Const clRegimeTEMSNagano As Integer = 123
    Private Const clRegimeDADSU As Integer = 124
    Private Const clRegimeDUCSWEB As Integer = 125
    Private Const clRegimeRSIRECI As Integer = 126
    ''' <summary>
    ''' A new fixed code must also get its own Case in GetTypeDestinataire. Otherwise it falls
    ''' through to the TYPEDEST lookup.
    ''' </summary>
    Private Const clRegimeENVOICDDO As Integer = 127

    ''' <summary>
    ''' Returns the two-letter recipient type for a regime code, or "ERREUR". bJeCause only controls
    ''' whether the user sees a message box; the return value is the same either way. For example,
    ''' 115 gives "FE", 100 gives "", and a regime with TYPEDEST value "01" gives "01".
    ''' </summary>
    Public Function GetTypeDestinataire(ByRef lCodeRegime As Integer, ByRef bJeCause As Boolean) As String
        Dim RS As Recordset

        'retourner le code nomemclature du type de destinataire associé au code régime 'pCodeRegime'

        'ON RECUPERE LE TYPE DU DESTINATAIRE
        On Error GoTo GetTypeDestinataire

        'ON CONTROLE LA PERIODICITE POUR LES REGIMES AGRICOLES ==> ON DEFINIT A PARTIR DE QUEL CODE
        'RERIME ON PEUT FAIRE DES REGROUPEMENTS DE FSE EN 'MM' OU EN 'TM' CELA CORRESPOND A LA VALEUR
        'MAXIMUM DU CODE REGIME POUR LEQUEL ON FAIT DES REGROUPEMENTS EN 'MM' (ET 'TM').
        'CODE REGIME = 93 MSA
        'CODE REGIME = 99 RSI
        Select Case lCodeRegime
            ' Codes 100 to 127 are answered without touching the database. Only the front-office
            ' invoice (115) returns a non-empty type.
            Case clRegimeCPAM
                GetTypeDestinataire = ""
            Case clRegimeCRAMAlsace
                GetTypeDestinataire = ""
            Case clRegimeCRAMPicardie
                GetTypeDestinataire = ""
            Case clRegimeCRAMMartinique
                GetTypeDestinataire = ""
            Case clRegimeCPAMTOMNord
                GetTypeDestinataire = ""
            Case clRegimeCPAMTOMSud
                GetTypeDestinataire = ""
            Case clRegimeMSATOMNord
                GetTypeDestinataire = ""
            Case clRegimeMSATOMSud
                GetTypeDestinataire = ""
            Case clRegimeRSITOMNord
                GetTypeDestinataire = ""
            Case clRegimeRSITOMSud
                GetTypeDestinataire = ""
            Case clRegimeCNRACL
                GetTypeDestinataire = ""
            Case clRegimeETUDIANTMUTUELLE
                GetTypeDestinataire = ""
            Case clRegimeETUDIANTSS
                GetTypeDestinataire = ""
            Case clRegimePRESTBULLETIN1
                GetTypeDestinataire = ""
            Case clRegimePRESTBULLETIN2
                GetTypeDestinataire = ""
            Case clRegimeFACTUREFRONT
                GetTypeDestinataire = "FE"
            Case clRegimeETABPAIEMENTDIRECT
                GetTypeDestinataire = ""
            Case clRegimePHARMASSURWEB
                GetTypeDestinataire = ""
            Case clRegimePHARMASSURPALM
                GetTypeDestinataire = ""
            Case clRegimeSCORVITAL
                GetTypeDestinataire = ""
            Case clRegimeEBP
                GetTypeDestinataire = ""
            Case clRegimeTEMSPyth
                GetTypeDestinataire = ""
            Case clRegimeTEMSDMX
                GetTypeDestinataire = ""
            Case clRegimeTEMSNagano
                GetTypeDestinataire = ""
            Case clRegimeDADSU
                GetTypeDestinataire = ""
            Case clRegimeDUCSWEB
                GetTypeDestinataire = ""
            Case clRegimeRSIRECI
                GetTypeDestinataire = ""
            Case clRegimeENVOICDDO
                GetTypeDestinataire = ""

            Case Else
                'ON RECUPERE LE TYPE DE DESTINATAIRE DANS LA TABLE CORRESPONDANTE
                'APPELEE 'TYPEDEST'
                RS = accesbd32.base_envoi.OpenRecordset("select typedestinataire from typedest where regime = " & lCodeRegime, dbOpenForwardOnly)
                ' A regime with no TYPEDEST row gives "ERREUR", and the recordset is closed before
                ' the early exit.
                If RS.EOF Then
                    If bJeCause Then
                        MsgBox("Impossible de télétransmettre : type de destinataire non défini pour le régime " & lCodeRegime & "." & vbCrLf & vbCrLf & "Vérifiez la table des types de destinataires.", vbOKOnly + vbCritical, "TransCAM")
                    End If
                    GetTypeDestinataire = "ERREUR"
                    RS.Close()
                    RS = Nothing
                    Exit Function
                Else
                    ' The stored type must be exactly two characters long. Values such as "1" or
                    ' "ABC" give "ERREUR".
                    If Len(NullDonneVide(RS.Fields("typedestinataire"))) <> 2 Then
                        If bJeCause Then
                            MsgBox("Impossible de télétransmettre : type de destinataire incorrect pour le régime " & lCodeRegime & "." & vbCrLf & vbCrLf & "Vérifiez la table des types de destinataires.", vbOKOnly + vbCritical, "TransCAM")
                        End If
                        GetTypeDestinataire = "ERREUR"
                        RS.Close()
                        RS = Nothing
                        Exit Function
                    Else
                        GetTypeDestinataire = NullDonneVide(RS.Fields("typedestinataire"))
                    End If
                End If
                RS.Close()
                RS = Nothing
        End Select
        ' This Exit Function keeps a successful call from running into the error handler below.
        Exit Function

' Any runtime error in the lookup, such as a missing TYPEDEST table, ends here with "ERREUR".
GetTypeDestinataire:
        If bJeCause Then
            MsgBox("Impossible de télétransmettre : erreur lors de la récupération du type de destinataire du code régime " & lCodeRegime & "." & vbCrLf & vbCrLf & "Vérifiez la table des types de destinataires.", vbOKOnly + vbCritical, "TransCAM")
        End If
        GetTypeDestinataire = "ERREUR"

    End Function

    ''' <summary>
    ''' Returns the first eight characters of nocps. For example, "123456789" gives "12345678", and
    ''' a shorter string is returned whole.
    ''' </summary>
    Public Function TransGetRacineBAL(ByRef nocps As String, ByRef lCodeRegime As Integer) As String
        Dim pCodeCaisse As String


        pCodeCaisse = Left$(nocps, 8)
        TransGetRacineBAL = pCodeCaisse

    End Function

    ''' <summary>
    ''' Returns the uppercased SDES_TYPE_FSE of the first stored invoice of the lot, or "E" when the
    ''' lot has none. The provisional-ARL branch of the service-message handler relies on this.
    ''' </summary>
    Public Function TransRecupTypeLot(ByVal NoLot As Integer) As String
        '############################################################################
        ' creation : 	le 16/08/1999
        ' paramètres ::	NoLot : code du lot dont on cherche le type
        ' fonction ::	ramener le type de fse ( bleue "S" ou blanche "E" )
        '############################################################################

        Dim RS As Recordset

        RS = accesbd32.base_envoi.OpenRecordset("select SDES_TYPE_FSE from stockage_DES where SDES_NO_LOT = " & NoLot, dbOpenDynaset)
        If RS.EOF Then
            TransRecupTypeLot = "E"
        Else
            TransRecupTypeLot = UCase(RS.Fields("SDES_TYPE_FSE").Value)
        End If

        RS.Close()
        RS = Nothing

    End Function

    ''' <summary>
    ''' Looks up the DRE linked to FSE nofse in the bdd database. The option 4 is DAO's snapshot
    ''' type, so the read makes no edits. The result is 0 when there is no such row.
    ''' </summary>
    Public Function DREassociee(ByVal nofse) As Integer
        '############################################################################
        ' paramètres ::	numéro de la FSE
        ' fonction ::	ramener le numéro de la DRE associée
        '############################################################################

        Dim lNoDre As Integer
        Dim RS As Recordset
        'récupérer le numéro de l'association aller et retour

        lNoDre = 0
        RS = accesbd32.bdd.OpenRecordset("select SDES_NO_FSE_ASSOCIEE, SDES_NO_DRE_ASSOCIEE from stockage_des where sdes_code =" & nofse, 4)
        If RS.EOF = False Then
            lNoDre = RS.Fields("SDES_NO_DRE_ASSOCIEE").Value
        End If
        RS.Close()
        RS = Nothing

        DREassociee = lNoDre
    End Function


    ''' <summary>
    ''' Mirror of DREassociee: it reads the same two columns for the row NoDre and returns the
    ''' linked FSE number, or 0 when there is no row.
    ''' </summary>
    Public Function FSEassociee(ByVal NoDre) As Integer
        '############################################################################
        ' paramètres ::	numéro de la DRE
        ' fonction ::	ramener le numéro de la FSE associée
        '############################################################################

        Dim lNoFse As Integer
        Dim RS As Recordset
        'récupérer le numéro de l'association aller et retour

        lNoFse = 0
        RS = accesbd32.bdd.OpenRecordset("select SDES_NO_FSE_ASSOCIEE, SDES_NO_DRE_ASSOCIEE from stockage_des where sdes_code =" & NoDre, 4)
        If RS.EOF = False Then
            lNoFse = RS.Fields("SDES_NO_FSE_ASSOCIEE").Value
        End If
        RS.Close()
        RS = Nothing

        FSEassociee = lNoFse
    End Function
    ''' <summary>
    ''' Reads env_etat of one lot from the database given as d and maps the values 0 to 7 one by one
    ''' to EtatLot. Any other value, a missing lot, or a runtime error gives ETATLOT_INCONNU.
    ''' </summary>
    Public Function RecupEtatLot(ByVal d As Database, NoLot As Integer) As EtatLot
        '############################################################################
        ' création ::	avril 2009
        ' paramètres ::	Base à parcourir, code du lot
        ' fonction ::	état du lot ramené
        '############################################################################

        On Error GoTo RecupEtatLot
        Dim Rs As Recordset
        Dim Et As Object

        Rs = d.OpenRecordset("select * from envoi_lot where env_code = " & NoLot, dbOpenDynaset)

        If Rs.EOF Then
            RecupEtatLot = EtatLot.ETATLOT_INCONNU
        Else
            Et = Rs.Fields("env_etat").Value
            ' Each match closes the recordset and returns at once, so the state mapping is
            ' explicit rather than a cast. For example, a stored 8 gives ETATLOT_INCONNU.
            If Et = 0 Then RecupEtatLot = EtatLot.ETATLOT_ENCOURS : Rs.Close() : Exit Function
            If Et = 1 Then RecupEtatLot = EtatLot.ETATLOT_AENVOYER : Rs.Close() : Exit Function
            If Et = 2 Then RecupEtatLot = EtatLot.ETATLOT_DIFFERE : Rs.Close() : Exit Function
            If Et = 3 Then RecupEtatLot = EtatLot.ETATLOT_ENVOYE : Rs.Close() : Exit Function
            If Et = 4 Then RecupEtatLot = EtatLot.ETATLOT_ARLRECU : Rs.Close() : Exit Function
            If Et = 5 Then RecupEtatLot = EtatLot.ETATLOT_ENVOIEC : Rs.Close() : Exit Function
            If Et = 6 Then RecupEtatLot = EtatLot.ETATLOT_ATRAITERMANUELLEMENT : Rs.Close() : Exit Function
            If Et = 7 Then RecupEtatLot = EtatLot.ETATLOT_TRAITEMANUELLEMENT : Rs.Close() : Exit Function
            RecupEtatLot = EtatLot.ETATLOT_INCONNU
        End If
        Rs.Close()
        Rs = Nothing

        Exit Function
' Errors are swallowed without a message, and the lot is reported as unknown.
RecupEtatLot:
        'PLUS DE MESSAGE !
        RecupEtatLot = EtatLot.ETATLOT_INCONNU

    End Function

End Module
