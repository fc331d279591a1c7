Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports TransCAM_Library.structures_publiques_fse
Imports DAO

Public Module Internet
    Public Function INTERNETTransferts(ByRef bJeCause As Short) As Short
        Dim identifiant As String
        Dim Ret As Integer
        Dim RetPassword As Integer
        Dim bInternetInitClose As Short
        Dim item As DAO.Recordset
        Dim BBlokInternet As Short
        Dim n As Short
        Dim retourFisis As Integer
        Dim iNewPop As Integer

        identifiant = ""

        Dim nombcrincar As New VB6.FixedLengthString(255)

        '====================================================================================== Initialisation
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        BBlokInternet = True
        n = False

        ' With newPop = 1 (the default), every FISISV_* call below is skipped and treated as
        ' returning 0. Receiving then goes through PopInterface instead.
        iNewPop = GetPrivateProfileint("general", "newPop", 1, tcecini)

        '======================================================================================================
        '=======================================================


        ' Récup de l'eventuel ParamEnv;situationcourante;Situation courante : on transmet
        ' seulement pour cette situation courante
        If GetPrivateProfileint("ParamEnv", "situationcourante", 1, tcecini) Then
            ' With situationcourante nonzero (the default), only the current practitioner is
            ' transmitted; otherwise every practitioner with a billing number and key is
            ' transmitted.
            item = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null")
        Else
            item = bdd.OpenRecordset("select * from praticien where noidentfac is not null and cleidentfac is not null")
        End If

        ' Récupérer l'adresse
        Do While Not item.EOF
            ' The billing number and its key are concatenated, and a "0" is prefixed when used as
            ' the fisisv32.ini section.
            identifiant = item("noidentfac").Value & item("cleidentfac").Value
            ' On teste si le praticien à un numéro National pour savoir si on transmet directement ou non
            If IsDBNull(item("noidentnat").Value) Then
                ' A single practitioner with a null noidentnat aborts the whole run, including
                ' those not yet processed.
                MsgBox("Enregistrement PRATICIEN non valide (Champ noidentnat invalide)" & vbCrLf & "Télétransmission IMPOSSIBLE" & vbCrLf & "Contactez le support technique TransCAM", MsgBoxStyle.Critical, "TransCAM")
                ResultatTransec = "Enregistrement PRATICIEN non valide (Champ noidentnat invalide), télétransmission IMPOSSIBLE : contactez le support technique TransCAM"
                ResultatTransecInt = &H0
                Cursor.Current = Cursors.Default
                TransEcrireResultat()
                INTERNETTransferts = False
                Exit Function
            End If
            ' Est ce que le Login Pop3 existe pour ce cps
            Ret = GetPrivateProfileString("0" & identifiant, "Pop3Login", "", nombcrincar.Value, 255, "fisisv32.ini")
            RetPassword = GetPrivateProfileString("0" & identifiant, "Pop3Password", "", nombcrincar.Value, 255, "fisisv32.ini")
            ' Si le login est paramétré alors on transmet
            If Ret Then
                ' n records that at least one practitioner had a POP login; it drives the message
                ' shown after the loop.
                n = True
                ' On ouvre la session que si necessaire
                If Not bInternetInitClose Then
                    bInternetInitClose = -1
                    If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                        Log("TransCAM .... Transferts Internet Initialisation ....")
                        interface_librairie.afficherMessageAttente("Transferts Internet Initialisation")
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    End If
                    If iNewPop = 1 Then
                        retourFisis = 0
                    Else
                        retourFisis = FISISV_INTERNETinit()
                    End If
                    ' The message box for -1 appears only when the call is interactive. Every
                    ' nonzero code ends the run.
                    Select Case retourFisis
                        Case -1
                            If bJeCause Then
                                Cursor.Current = Cursors.Default
                                MsgBox("Impossible d'ouvrir une session internet. Vérifiez votre configuration.", vbExclamation, "TransCAM")
                                Log("Impossible d'ouvrir une session internet. Vérifiez votre configuration.")
                            End If
                            ResultatTransec = "Impossible d'ouvrir une session internet. Vérifiez votre configuration."
                            ResultatTransecInt = 0
                            Cursor.Current = Cursors.Default
                            TransEcrireResultat()
                            INTERNETTransferts = False
                            Exit Function
                        Case 0
                        Case Else
                            ResultatTransec = "Erreur rencontrée dans INTERNET_init : " & retourFisis
                            Log("Erreur rencontrée dans INTERNET_init : " & retourFisis)
                            ResultatTransecInt = 0
                            Cursor.Current = Cursors.Default
                            TransEcrireResultat()
                            INTERNETTransferts = False
                            Exit Function
                    End Select
                End If ' Not bInternetInitClose
                ' Ouverture de la message box internet et connection à la boite pop
                If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                    Log("TransCAM .... Transferts Internet login pop ....")
                    interface_librairie.afficherMessageAttente("Transferts Internet login pop")
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If
                If iNewPop = 1 Then
                    retourFisis = 0
                Else
                    retourFisis = FISISV_INTERNETloginPOP(RecupRSSid(identifiant))
                End If
                ' A POP login failure ends the whole run; the remaining practitioners are not
                ' processed.
                If retourFisis <> 0 Then
                    If iNewPop = 1 Then
                        retourFisis = 0
                    Else
                        retourFisis = FISISV_INTERNETclose()
                    End If
                    ResultatTransec = "Erreur de connexion POP, login=" & RecupRSSid(identifiant)
                    ResultatTransecInt = 0
                    Cursor.Current = Cursors.Default
                    TransEcrireResultat()
                    Log("Erreur de connexion POP, login=" & RecupRSSid(identifiant))
                    INTERNETTransferts = False
                    item.Close()
                    Exit Function
                End If ' Pbme de connexion POP
                ' Re/connexion à la POP OK
                ' Réception des fichiers
                If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                    interface_librairie.afficherMessageAttente("Transferts Internet Réception des fichiers : no de cps = " & identifiant)
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If
                Log("Réception des fichiers : no de cps = " & identifiant)
                ' Receiving and processing of ARL, RSP and service messages run before sending, so
                ' acknowledgements already in the mailbox are handled before new batches go out.
                If INTERNETrecevoir(identifiant) Then
                    ' Fermeture de la session POP
                    If iNewPop = 1 Then
                        retourFisis = 0
                    Else
                        retourFisis = FISISV_INTERNETlogoutPOP()
                    End If

                    ' Traitement des ARL et RSP
                    If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                        interface_librairie.afficherMessageAttente("Traitement des ARL et RSP : no de cps = " & identifiant)
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    End If
                    Log("Traitement des ARL et RSP : no de cps = " & identifiant)
                    ' séparation entre BAL IN et BALERR
                    TransTraiterTousARLetRSP_BALin(True)
                    Log("Traitement des messages de service et des ANR : no de cps = " & identifiant)
                    TransTraiterTousANRetService_BALerr(True)

                    ' Récup des paramètres SMTP

                    Dim identifiantConnexionSmtp As String = ""
                    Dim cheminFichierIni As String = ""
                    retrieveConnectionIniInfos(identifiantConnexionSmtp, cheminFichierIni)
                    retourFisis = GetPrivateProfileString(identifiantConnexionSmtp, "SmtpServer", "", nombcrincar.Value, 255, cheminFichierIni)
                    ' The buffer is fixed at 255 characters; only the returned length is kept. An
                    ' empty SmtpServer gives an empty string.
                    Dim adresseSmtp As String = Left(nombcrincar.Value, retourFisis)
                    Dim portSmtp As Integer = GetPrivateProfileint(identifiantConnexionSmtp, "Smtpport", 25, cheminFichierIni)
                    ' Credentials stay Nothing unless Smtplogin = 1. The port defaults to 25.
                    Dim credentialsSmtp As System.Net.NetworkCredential = Nothing
                    ' récupération login/password smtp dans le ini
                    If GetPrivateProfileint(identifiantConnexionSmtp, "Smtplogin", 0, cheminFichierIni) = 1 Then
                        retourFisis = GetPrivateProfileString(identifiantConnexionSmtp, "Smtpuser", "", nombcrincar.Value, 255, cheminFichierIni)
                        Dim smtpUser As String = Left(nombcrincar.Value, retourFisis)
                        retourFisis = GetPrivateProfileString(identifiantConnexionSmtp, "Smtppassword", "", nombcrincar.Value, 255, cheminFichierIni)
                        ' Smtpuser and Smtppassword are read as base64. A value whose length is
                        ' not a multiple of 4 decodes to an empty string after a message box.
                        Dim smtpPass As String = Left(nombcrincar.Value, retourFisis)
                        ' on décode les creds du fichier ini
                        smtpUser = Base64Decode(smtpUser)
                        smtpPass = Base64Decode(smtpPass)
                        ' seulement en cas de login/pass SMTP
                        credentialsSmtp = New System.Net.NetworkCredential(smtpUser, smtpPass)
                    End If
                    retourFisis = GetPrivateProfileString(identifiantConnexionSmtp, "MailAddr", "", nombcrincar.Value, 255, cheminFichierIni)
                    Dim adresseDestinataireTMP As String = Left(nombcrincar.Value, retourFisis)
                    ' EnableSSL
                    Dim enableSSL_global As Boolean = truesiun(GetPrivateProfileint(identifiantConnexionSmtp, "enableSMTPSSL", 0, cheminFichierIni))
                    initialiserClientSMTP(adresseSmtp, portSmtp, adresseDestinataireTMP, credentialsSmtp, enableSSL_global)

                    If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                        interface_librairie.afficherMessageAttente("Envoi des fichiers : no de cps = " & identifiant)
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    End If
                    Log("Envoi des fichiers : no de cps = " & identifiant)
                    ' Success is True (-1). An early exit returns 0, which also counts as failure
                    ' and stops the whole run.
                    If INTERNETEnvoyerFichiers(identifiant) <> -1 Then
                        ResultatTransec = "Erreur d'envoi des fichiers : no de cps = " & identifiant
                        ResultatTransecInt = 0
                        Cursor.Current = Cursors.Default
                        TransEcrireResultat()
                        Log("Erreur d'envoi des fichiers : no de cps = " & identifiant)
                        INTERNETTransferts = False
                        item.Close()
                        If GetPrivateProfileint("options", "utiliserCDO", 0, tcecini) = 1 Then
                            retourFisis = CDOinternetlogoutsmtp()
                        End If
                        Exit Function
                    End If



                    ' Traitement des lots sans ARL qui n'ont pas eu d'erreur d'envoi :
                    ' On change leur état pour leur permettre d'être purgés
                    Log("Traitement des lots sans ARL " & identifiant)
                    ' Reached only when every file of this practitioner was sent without error.
                    retourFisis = TransTraiterLotsPraticienSansARL(identifiant)

                    If GetPrivateProfileint("options", "utiliserCDO", 0, tcecini) = 1 Then
                        retourFisis = CDOinternetlogoutsmtp()
                    End If
                    Log("Voir fichiers à mettre à jour " & identifiant)
                    transvoirfichiersamettreajour()

                    ' FERME LA BOITE
                    ' Fermeture de la session internet
                    If iNewPop = 1 Then
                        retourFisis = 0
                    ElseIf Not bInternetInitClose Then
                        retourFisis = FISISV_INTERNETclose()
                    End If

                Else
                    ' Erreur sur la récéption de fichiers

                    ResultatTransec = "Erreur de réception des fichiers : no de cps = " & identifiant
                    ResultatTransecInt = 0
                    Cursor.Current = Cursors.Default
                    TransEcrireResultat()
                    Log("Erreur de réception des fichiers : no de cps = " & identifiant)
                    INTERNETTransferts = False
                    item.Close()

                    ' Fermeture de la session POP
                    If iNewPop = 1 Then
                        retourFisis = 0
                    Else
                        retourFisis = FISISV_INTERNETlogoutPOP()
                    End If
                    ' Fermeture de la session internet
                    If iNewPop = 1 Then
                        retourFisis = 0
                    ElseIf Not bInternetInitClose Then
                        retourFisis = FISISV_INTERNETclose()
                    End If
                    Exit Function
                End If ' Prog reception
            End If 'If Ret Then

            item.MoveNext()
        Loop

        Log("Déconnection Internet " & identifiant)
        If iNewPop = 1 Then
            retourFisis = 0
        Else
            ' The session is closed only if it was opened for at least one practitioner.
            If bInternetInitClose Then retourFisis = FISISV_INTERNETclose()
        End If

        '=======================================================
        item.Close()
        item = Nothing

        Cursor.Current = Cursors.Default
        If bJeCause Then
            ' Shown only for an interactive call when no practitioner had a POP login.
            If Not n Then
                MsgBox("L'accès à internet n'a pas été paramétré correctement. Les transferts n'ont pas été effectués.", MsgBoxStyle.Information, "TransCAM")
            End If
        End If

        ' BBlokInternet is set True at the start and never changed, so a completed loop returns
        ' True even when nothing was sent.
        If BBlokInternet Then
            INTERNETTransferts = True
        Else
            INTERNETTransferts = False
        End If

        Exit Function


    End Function

    ''' <summary>
    ''' Reçoit les fichiers arrivés pour un cps dans la boite emetteur et gére les
    ''' envois de ARL, restitutions de lot, plus les enfichage de ANR et RSP sur transec
    ''' </summary>
    ''' <param name="nocps">numéro identifiant du cps</param>
    ''' <param name="bJeCause"></param>
    ''' <returns>0 en cas d'erreur , -1 si Ok</returns>
    ''' <remarks></remarks>
    ''' <history>
    '''   25.08.06 Ajout paramétrage pour utiliser BALERR
    ''' </history>
    Public Function INTERNETrecevoir(ByRef nocps As String, Optional ByRef bJeCause As Short = True) As Short

        Dim Chaine As String
        Dim chainebalerr As String
        Dim Ret As Integer
        Dim nombcrincar As New VB6.FixedLengthString(255)
        Dim nombcrincarBal As New VB6.FixedLengthString(255)
        Dim path As String

        'Path = élément parent + BAL
        Dim balpath As String
        Dim balerrpath As String
        Dim rs As String

        Dim mIdentifiantCPS As String

        Cursor.Current = Cursors.WaitCursor

        '=====================================================================================
        ' Récupération du nom bal et balerr (du premier cps seulement)
        Ret = GetPrivateProfileString("inbox", "balinpath", "In\", nombcrincar.Value, 255, tcecini)
        ' Each folder name read from the ini is forced to end with a backslash so the
        ' concatenations below produce valid paths.
        Chaine = Trim(Left(nombcrincar.Value, Ret))
        If Right(Chaine, 1) <> "\" Then Chaine = Chaine & "\"

        Ret = GetPrivateProfileString("RSS", "balerrpath", "Err\", nombcrincar.Value, 255, tcecini)
        chainebalerr = Trim(Left(nombcrincar.Value, Ret))
        If Right(chainebalerr, 1) <> "\" Then chainebalerr = chainebalerr & "\"

        '=====================================================================================
        ' Traitement : on va effectuer un receive par CPS
        ' On reçoit la bal
        Ret = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", nombcrincarBal.Value, 255, tcecini)
        balpath = Trim(Left(nombcrincarBal.Value, Ret))
        If Right(balpath, 1) <> "\" Then balpath = balpath & "\"

        rs = TransGetRacineBAL(nocps, 1)
        If Right(rs, 1) <> "\" Then rs = rs & "\"
        ' Example with the defaults: balpath C:\TransCAM\BAL\ becomes C:\TransCAM\BAL\ followed by
        ' the mailbox root, then In\. The error box is built the same way, ending in Err\.
        path = balpath

        ' On reçoit la balerr
        balerrpath = balpath
        ' Récup du véritable path des bal et balerr
        path = path & rs & Chaine
        balerrpath = balerrpath & rs & chainebalerr

        ' In replacement mode, messages are filtered on the replacement identity instead of nocps.
        If moderemplacement = 1 Then
            mIdentifiantCPS = identremplace & cleidentremplace
            Log("Réception des fichier du PS : " & mIdentifiantCPS & " (Mode remplacement)")
        Else
            mIdentifiantCPS = nocps
            Log("Réception des fichier du PS : " & mIdentifiantCPS & " BAL : " & path & " BALERR : " & balerrpath)
        End If

        '=====================================================================================
        ' Réception via POP ou bien via FISIS
        '=====================================================================================
        If GetPrivateProfileint("general", "newPop", 1, tcecini) = 1 Then
            ' POP settings come from the same ini section and file as the SMTP settings. Defaults
            ' are port 110 and no SSL.
            Dim clientPop As PopInterface = Nothing
            Try

                ' Récup des paramètres de connexion
                Dim identifiantConnexionSmtp As String = ""
                Dim cheminFichierIni As String = ""
                retrieveConnectionIniInfos(identifiantConnexionSmtp, cheminFichierIni)

                clientPop = New PopInterface()
                Ret = GetPrivateProfileString(identifiantConnexionSmtp, "Pop3Server", "", nombcrincar.Value, 255, cheminFichierIni)
                Dim serveurPop As String = Left(nombcrincar.Value, Ret)
                Dim portPop As Integer = GetPrivateProfileint(identifiantConnexionSmtp, "Pop3ServerPort", 110, cheminFichierIni)
                Dim popUseSSL As Integer = GetPrivateProfileint(identifiantConnexionSmtp, "PopUseSSL", 0, cheminFichierIni)
                Ret = GetPrivateProfileString(identifiantConnexionSmtp, "Pop3Login", "", nombcrincar.Value, 255, cheminFichierIni)
                Dim loginPop As String = Left(nombcrincar.Value, Ret)
                Ret = GetPrivateProfileString(identifiantConnexionSmtp, "Pop3Password", "", nombcrincar.Value, 255, cheminFichierIni)
                Dim passwordPop As String = Left(nombcrincar.Value, Ret)
                clientPop.initialiserClientPOP(serveurPop, portPop, truesiun(popUseSSL), loginPop, passwordPop)

                ' réception en mode POP
                Ret = clientPop.pop_recevoir(path, balerrpath, "SV/00000" & mIdentifiantCPS)
                clientPop.disposeClient()

            Catch ex As Exception
                Dim traceExceptionMsg As String
                If clientPop IsNot Nothing Then clientPop.disposeClient()
                If ex.InnerException Is Nothing Then
                    traceExceptionMsg = "exception dans la reception : " & ex.Message & " " & ex.StackTrace
                Else
                    traceExceptionMsg = "exception dans la reception : " & ex.Message & " " & ex.InnerException.Message & " " & ex.StackTrace
                End If

                Log(traceExceptionMsg)

                MessageBox.Show(traceExceptionMsg)

                ResultatTransec = "Erreur de récupération des ARL et RSP"
                ResultatTransecInt = 0
                Cursor.Current = Cursors.Default
                TransEcrireResultat()
                INTERNETrecevoir = False
                Exit Function
            End Try
        Else
            Try
                ' Code ancienne dll FISIS
                Ret = FISISV_INTERNETreceive(path, balerrpath, "SV/00000" & mIdentifiantCPS)
                ' The FISIS receive reports success as either 0 or -1.
                If Ret <> 0 And Ret <> -1 Then
                    Ret = FISISV_INTERNETlogoutPOP()
                    Ret = FISISV_INTERNETclose()
                    ResultatTransec = "Erreur de récupération des ARL et RSP"
                    ResultatTransecInt = 0
                    Cursor.Current = Cursors.Default
                    TransEcrireResultat()
                    Log("Erreur de récupération des ARL et RSP")
                    INTERNETrecevoir = False
                    Exit Function
                End If
            Catch ex As Exception
                Log("Erreur de récupération des ARL et RSP " & ex.Message & vbCrLf & "Retour : " & Ret)
                Ret = FISISV_INTERNETlogoutPOP()
                Ret = FISISV_INTERNETclose()
                ResultatTransec = "Erreur de récupération des ARL et RSP"
                ResultatTransecInt = 0
                Cursor.Current = Cursors.Default
                TransEcrireResultat()
                INTERNETrecevoir = False
                Exit Function
            End Try
        End If

        ' Success overwrites ResultatTransec; later steps in INTERNETTransferts write it again.
        Cursor.Current = Cursors.Default
        ResultatTransec = "Transmission effectuée correctement"
        ResultatTransecInt = -1
        TransEcrireResultat()
        INTERNETrecevoir = True
    End Function

    ''' <summary>
    ''' recupere tous les fichiers qui ont été chargés dans la transec
    ''' et les envoyes un par un à l'internet
    ''' en modifiant leur etatlot
    ''' </summary>
    ''' <param name="nocps">no cps devant récupérer les ANR</param>
    ''' <param name="BJeCause"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 1.8.5 09.05.2006 : après récup d'un adresse via le nrbal, on regrade l'adresse trouvée
    '''      dans Bal.mdb au cas où les adresses stockées sont fausses
    ''' 1.9.0 01.07.2006 gestion de plusieurs signatures par praticien
    ''' 1.9.1 09.10.2006 ajout DRE.NR.001.9@cnda.rss.fr en FSE demo
    ''' 1.9.4 traitement factures AMC et AMG
    ''' </remarks>
    ''' <history>
    ''' 07.03.2007 : modification chemin acces bdd
    ''' </history>
    Public Function INTERNETEnvoyerFichiers(ByRef nocps As String, Optional ByRef bJeCause As Short = True) As Short

        Dim item As DAO.Recordset, exped As Recordset
        Dim Chaine As String
        Dim PrefixeSujet As String
        Dim Sujet As String
        Dim numlot As Integer
        Dim nombled As Integer
        Dim Typeetsuffixe_compression As String
        Dim structuresFlux As String
        Dim Ret As Integer
        Dim identifiant As String
        Dim repnocps As String

        Dim destinataire As String
        Dim numeroflux As String

        ' utilisée pour le certificat sesamvitale
        Dim certificat As String

        Cursor.Current = Cursors.WaitCursor

        '--- Création du Sujet : "depart + SV/00000" & nocps & " "  & jj/mm/aaaa hh:nn:ss
        If moderemplacement = 1 Then
            identifiant = identremplace & cleidentremplace
        Else
            identifiant = nocps
        End If

        ' récupère des les envoi_lots la liste des bal/fichier valide (Etat = 5)
        Chaine = "SELECT DISTINCT ENVOI_LOT.ENV_NO_EMETTEUR, ENVOI_LOT.ENV_TYPE_FLUX, ENVOI_LOT.ENV_DRE_ADRESSE,ENVOI_LOT.ENV_DRE_DOMAINE,ENVOI_LOT.ENV_TYPE_FACTURE, ENVOI_LOT.ENV_TYPE_EMETTEUR, ENVOI_LOT.ENV_ARL_EMETTEUR, " &
                 "ENVOI_LOT.ENV_NOM_PRAT, ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER " &
                 "From ENVOI_LOT Where (((ENVOI_LOT.ENV_NO_EMETTEUR) = '" & Replace(identifiant, "'", "''") & "') And ((ENVOI_LOT.ENV_ETAT) = 5)) order by ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER"
        item = base_envoi.OpenRecordset(Chaine)

        ' DAO only reports the full RecordCount after MoveLast; MoveFirst then puts the loop back
        ' on the first row.
        If Not item.EOF Then
            item.MoveLast()
            Log("Nombre théorique de fichiers à envoyer : " & item.RecordCount)
            item.MoveFirst()
        End If

        ' Pour chacun des envois valides, on va charger les prestations correspondantes et les envoyer
        Dim fichbal As String = ""
        Dim fichfichier As String = ""
        Do While Not item.EOF

            ' Si le fichier et la bal différent du précédent
            If (item("ENV_BAL").Value <> fichbal) Or (item("ENV_FICHIER").Value <> fichfichier) Then
                ' Rows come ordered by BAL then file, so the rows of one file are adjacent and the
                ' file is sent only once. The first row of each file decides the destination, flow
                ' type and certificate.
                fichbal = item("ENV_BAL").Value
                fichfichier = item("ENV_FICHIER").Value
                Log("envoi du fichier " & fichfichier & " de la bal " & fichbal)
                If IsDBNull(item("ENV_TYPE_FACTURE").Value) OrElse item("ENV_TYPE_FACTURE").Value = 1 Then
                    ' Adressage et sujet du message par defaut
                    ' à cause des fse adherent : les entetes du fichier NON ANONYME SONT FAUSSES !!!!!!!!!
                    ' deux methodes : on lit dans le nom de fichier : le nom du regime = destinataire
                    ' deuxieme methode : on lit le destinataire dans la table FSE (method MedecinAccordGesLot of VB6 mais récup itxA/B/C/D ou E
                    ' time-consuming (location.open_fse puis MedecinAccordGesLot puis remediation table
                    ' => on retient la première methode
                    '
                    ' on lit l'info dans ENV_REGROUP_FIC II-18-CCCC-SSS.itxB où CCCC est le code régime (CPAM, MSA, MGEN ....)
                    Dim regime As String = Mid(item("ENV_REGROUP_FIC").Value, 17, 2)
                    ' regime is taken from characters 17 to 18 of ENV_REGROUP_FIC and centre from
                    ' characters 21 to 23. These positions must stay in step with the name format
                    ' written into ENV_REGROUP_FIC.
                    Dim centre As String = Mid(item("ENV_REGROUP_FIC").Value, 21, 3)
                    destinataire = TransRecupAdressDest(regime, centre)
                    structuresFlux = "FSE"
                    Typeetsuffixe_compression = "B2"
                Else
                    ' la prestation a été saisit par un imprimeur => guichet de saisie avec un type de facture 2 ou 3
                    ' adressage du message sur l'adresse du GS
                    destinataire = item("ENV_DRE_ADRESSE").Value & "@" & item("ENV_DRE_DOMAINE").Value
                    structuresFlux = "DRE"
                    Typeetsuffixe_compression = "DR"
                End If ' item("ENV_TYPE_FACTURE").Value = 1 Or IsDBNull(item("ENV_TYPE_FACTURE").Value)

                ' The flow is FSE or DRE, optionally followed by TEST or DEMO, then a slash and
                ' the compression type. Examples: FSE/B2, FSETEST/B2, DREDEMO/DR. In RSS test mode
                ' with fsereelle set, a destination whose characters 3 to 5 are 349 always gets
                ' the plain flow.
                If RSStest And Mid(destinataire, 3, 3) = "349" And GetPrivateProfileint("RSS", "fsereelle", 0, tcecini) <> 0 Then
                    numeroflux = structuresFlux & "/" & Typeetsuffixe_compression
                Else
                    ' A T or D in the 24th character of ENV_REGROUP_FIC takes precedence over
                    ' ENV_TYPE_FLUX. Any other character falls back to ENV_TYPE_FLUX, where null
                    ' counts as empty and gives the plain flow.
                    Select Case UCase(Mid(item("ENV_REGROUP_FIC").Value, 24, 1))

                        Case "T" ' Le guichet emetteur a précisé une valeur
                            numeroflux = structuresFlux & "TEST" & "/" & Typeetsuffixe_compression
                        Case "D" ' Le guichet emetteur a précisé une valeur
                            numeroflux = structuresFlux & "DEMO" & "/" & Typeetsuffixe_compression

                        Case Else ' On n'a pas reçu de precision sur le type de flux a transmettre
                            ' on regarde si on a un ESF et si TypeFlux est à D sur le FSE
                            If NullDonneVide(item.Fields("ENV_TYPE_FLUX")) = "D" Then
                                numeroflux = structuresFlux & "DEMO" & "/" & Typeetsuffixe_compression
                            ElseIf NullDonneVide(item.Fields("ENV_TYPE_FLUX")) = "T" Then
                                numeroflux = structuresFlux & "TEST" & "/" & Typeetsuffixe_compression
                            Else
                                numeroflux = structuresFlux & "/" & Typeetsuffixe_compression
                            End If
                    End Select
                End If
                ' cherche le compteur pour tous les lots de la bal/fichier en cours
                ' l'incrémente du nombre de lots présent dans le fichier.
                Chaine = "SELECT ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_PREFIXE_SUJET, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER, " &
                         "ENVOI_LOT.ENV_NBRE_FSE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_RSS_SUJET, ENVOI_LOT.ENV_RSS_DEST " &
                         "From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_BAL)='" & Replace(item("ENV_BAL").Value, "'", "''") & "') AND ((ENVOI_LOT.ENV_FICHIER)='" & Replace(item("ENV_FICHIER").Value, "'", "''") & "'))"
                exped = base_envoi.OpenRecordset(Chaine)
                ' nombled totals ENV_NBRE_FSE over every lot of the file. Example: lots of 3 and 9
                ' give 12, written 00012 in the subject. A total above 99999 is written with more
                ' digits.
                nombled = 0
                numlot = 0
                PrefixeSujet = ""
                Do While Not exped.EOF
                    ' récupère le dernier numéro de lot en cours
                    If numlot = 0 Then
                        ' Only the first row with a nonzero result sets the lot number and subject
                        ' prefix. Example: ENV_CODE 1234567 gives numlot 34567, always below
                        ' 100000, so it fits the five-digit subject field. If the first code ends
                        ' in 00000, the next row supplies both values instead.
                        numlot = exped("ENV_CODE").Value Mod 100000
                        PrefixeSujet = NullDonneVide(exped("ENV_PREFIXE_SUJET"))
                    End If
                    ' incrémente le nombre de fse du fichier
                    nombled = nombled + exped("ENV_NBRE_FSE").Value
                    exped.MoveNext()
                Loop

                ' test avant envoi internet pour le sujet d'envoi à SSV
                ' faire un msgBox warning si pour une raison quelconque le sujet a changé de config
                If encoursagrement <> 0 Then
                    ' Right(Left("SV140700/", 8), 6) is "140700". A different prefix only raises a
                    ' warning; the send still goes ahead.
                    If Not Right(PrefixeSujet, 6) = Right(Left("SV140700/", 8), 6) Then
                        MsgBox("Attention : changement du sujet des messages, vérifier FISISV32.dll" & vbNewLine & "Sujet fourni par les SSV : " & Right(PrefixeSujet, 6) & vbNewLine & "Sujet défini dans FISISV32.DLL : " & Right(Left("SV140700/", 8), 6))
                    End If
                End If
                ' On envoie le fichier
                ' si on est en mode remplacement on doit prendre le nouvel identifiant
                If moderemplacement = 1 Then
                    repnocps = "00000" & identremplace & cleidentremplace
                Else
                    repnocps = item("ENV_ARL_EMETTEUR").Value
                End If

                ' on compose le sujet du message
                If Len(PrefixeSujet) = 0 Then
                    ' The subject is prefix/emitter/yyyymmddhhnnss followed by the five-digit lot
                    ' number, then /five-digit FSE count. Example: lot 34567 with 12 FSE ends in
                    ' hhnnss34567/00012. A null invoice type uses SV131000/, type 1 uses
                    ' SV140700/, and any other type uses DR followed by the last 7 characters of
                    ' SV140700/, which gives DR140700/.
                    If IsDBNull(item("ENV_TYPE_FACTURE").Value) Then
                        Sujet = "SV131000/" & repnocps & "/" &
                            VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") &
                            VB6.Format(numlot, "00000") & "/" &
                            VB6.Format(nombled, "00000")
                    ElseIf item("ENV_TYPE_FACTURE").Value = 1 Then
                        Sujet = "SV140700/" & repnocps & "/" &
                            VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") &
                            VB6.Format(numlot, "00000") & "/" &
                            VB6.Format(nombled, "00000")
                    Else
                        ' on met DR suivi des 7 derniers caractes de "SV140700/"
                        Sujet = "DR" & Right("SV140700/", 7) & repnocps & "/" &
                        VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") &
                        VB6.Format(numlot, "00000") & "/" &
                        VB6.Format(nombled, "00000")
                    End If
                Else
                    ' le prefixe est pris sur le SSV
                    Sujet = PrefixeSujet & "/" & repnocps & "/" &
                        VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") &
                        VB6.Format(numlot, "00000") & "/" &
                        VB6.Format(nombled, "00000")
                End If
                ' recuperer les differents fichiers pour créer l'enveloppe avant l'envoi
                ' on recupere les differents identifiants
                Dim mSmtpEmtConnId As String = ""
                Dim mSmtpConnId As String = ""
                ' The second value returned is used below as the ini file path, as in
                ' INTERNETTransferts.
                retrieveConnectionIniInfos(mSmtpEmtConnId, mSmtpConnId)

                '1. Recuperer le fichier de tete (un seul par SSV)
                '3. Fabrication du fichier en pkcs7
                ' bypass du pkcs7 si option présent
                Dim temp255c As New VB6.FixedLengthString(255)
                ' With useOct = 1, the destination comes only from octAdresseDeDestination and
                ' replaces the computed one. The FORCAGE_DEBUG prompts are then skipped.
                Dim tmpOct As Integer = GetPrivateProfileint(mSmtpEmtConnId, "useOct", 0, mSmtpConnId)
                If tmpOct = 1 Then

                    Ret = GetPrivateProfileString(
                        mSmtpEmtConnId,
                        "octAdresseDeDestination", "",
                        temp255c.Value,
                        255,
                        mSmtpConnId)
                    destinataire = Left(temp255c.Value, Ret)
                Else
                    '   RECUPERATION EVENTUELLE DU DESTINATAIRE DU MESSAGE DANS FISIS.INI POUR FORCER EN DUR LE DESTINATAIRE
                    If GetPrivateProfileint("FORCAGE_DEBUG", "destinataire", 0, tcecini) Then
                        ' The FORCAGE_DEBUG options open an InputBox for every file, so a run with
                        ' them set waits for the user.
                        If InStr(item("ENV_REGROUP_FIC").Value, "DRE.RSS.FR") Or encoursagrement = 1 Then
                            If InStr(item.Fields("ENV_REGROUP_FIC").Value, "OCDRE.RSS.FR") Then
                                destinataire = "DRE.9999999999.001.9@cnda.rss.fr"
                            ElseIf InStr(item.Fields("ENV_REGROUP_FIC").Value, "NRDRE.RSS.FR") Then
                                destinataire = " DRE.NR.001.9@cnda.rss.fr"
                            ElseIf InStr(item.Fields("ENV_REGROUP_FIC").Value, "RESMUT.TM.FR") Then
                                destinataire = " DRE.NR.001.9@cnda.rss.fr"
                            ElseIf InStr(item.Fields("ENV_REGROUP_FIC").Value, "IPDRE.RSS.FR") Then
                                destinataire = " DRE.IP.001.9@cnda.rss.fr"
                            ElseIf InStr(item.Fields("ENV_REGROUP_FIC").Value, "SADRE.RSS.FR") Then
                                destinataire = " DRE.SA.001.9@cnda.rss.fr"
                            ElseIf InStr(item.Fields("ENV_REGROUP_FIC").Value, "SPDRE.RSS.FR") Then
                                destinataire = " DRE.SP.001.9@cnda.rss.fr"
                            ElseIf InStr(item.Fields("ENV_REGROUP_FIC").Value, "MADRE.RSS.FR") Then
                                destinataire = " DRE.MA.001.9@cnda.rss.fr"
                            End If
                            If Not isDRE(item) Then
                                ' il s'agit d'un FSE donc le destinataire ressemblera à :
                                ' <CCN>349@349.<CCN>.rss.fr
                                Dim prefixeCCN = Left(destinataire, 2)
                                destinataire = prefixeCCN & "349@349." & prefixeCCN & ".rss.fr"
                            End If
                        End If
                        ' Any leading space in the proposed address is removed by the Trim applied
                        ' when sending.
                        destinataire = InputBox("FORCAGE : entrez le destinataire" & vbCrLf & "[Défaut : " & destinataire & "]", "FORCAGE", destinataire)
                    End If
                    If GetPrivateProfileint("FORCAGE_DEBUG", "typeflux", 0, tcecini) Then
                        numeroflux = InputBox("FORCAGE : entrez le type de flux" & vbCrLf & "[Défaut : " & numeroflux & "]", "FORCAGE", numeroflux)
                    End If
                End If
                'etape 4 : envoi du mail

                ' field_1_40_11 :  plus de créa pkcs7 client smtp => laisser le serveur gérer
                If tmpOct = 1 Then
                    ' ENV_BAL and ENV_FICHIER are joined with no separator added between them.
                    Dim Stream As IO.FileStream = IO.File.Open(item("ENV_BAL").Value & item("ENV_FICHIER").Value, IO.FileMode.Open)

                    ' lire le certificat dans le fichier .ini
                    Ret = GetPrivateProfileString(
                        mSmtpEmtConnId,
                        "octCertificat", "",
                        temp255c.Value,
                        255,
                        mSmtpConnId)
                    certificat = Left(temp255c.Value, Ret)

                    ' contentDesc global taille max RFC : 72 +"/"+ 1 => 73 caracteres
                    '===========================================================================
                    ' 1.40.11 : c'est le serveur qui doit enveloper avec pkcs7
                    If encoursagrement = 1 Then
                        ' In agreement mode, the computed certificate name replaces the one read
                        ' from the ini. forcageCertif is not passed on to the send in this branch.
                        Dim forcageCertif As Boolean = False
                        certificat = getCertificate_1_40_11(item, forcageCertif) ' force le nom du certificat à jour grace à la fonction de calcul
                    End If

                    ' contentDesc global
                    Dim contentDesc As String = numeroflux
                    ' Example: flow FSE/B2 with an empty compression suffix gives FSE/B2/K. With a
                    ' suffix s it gives FSE/B2 followed by s and K. With a single file the flow
                    ' part becomes FACTURE/SV.
                    If utiliserFichierUnique() Then
                        contentDesc = "FACTURE/SV"
                    End If
                    If suffixe_compression = "" Then
                        contentDesc = contentDesc & "/K"
                    Else
                        contentDesc = contentDesc & suffixe_compression & "K"
                    End If

                    ' forcer en local la carte test
                    ' 09.01.2014 field_1_40_20
                    If bloc1cps.Fields Is Nothing Then
                    ElseIf bloc1cps.Fields.Count >= 2 AndAlso Left(bloc1cps.Fields(2), 2) = "99" Then
                        ' A third field starting with 99 marks a test card. This code only ever
                        ' sets carte_de_test to True, which makes getCertificate_1_40_11 consult
                        ' the FORCAGE_DEBUG certificates.
                        carte_de_test = True
                    End If

                    ' on utilise la librairie SmtpClient .NET
                    Dim envoiSmtp As New appelSmtpStructure With {
                        .adresseDestinataire = Trim(destinataire),
                        .sujetMessage = Sujet,
                        .typeFichier = contentDesc,
                        .fluxATransmettre = Stream,
                        .nomFichierJoint = "FISIsv1.zip",
                        .nomCertificat = certificat,
                        .certificatSesamVitale = False
                    }
                    ' On failure the function exits with its default value 0, which
                    ' INTERNETTransferts treats as a send error. Files already sent in this call
                    ' keep their sent state.
                    If Not envoyerSMTP(envoiSmtp) Then
                        ResultatTransec = "Erreur rencontrée pendant l'envoi internet"
                        Log("Erreur rencontrée pendant l'envoi internet")
                        ResultatTransecInt = 0
                        Ret = FISISV_INTERNETclose()
                        Cursor.Current = Cursors.Default
                        TransEcrireResultat()
                        Stream.Close()
                        exped.Close()
                        item.Close()
                        Exit Function
                    End If
                    Stream.Close()

                Else ' utilisation de CDO
                    If GetPrivateProfileint("options", "utiliserCDO", 0, tcecini) = 1 Then

                        Ret = CDOinternetsend(RecupRSSid(nocps), Trim(destinataire),
                                Sujet, (numeroflux + suffixe_compression),
                                (item("ENV_BAL").Value & item("ENV_FICHIER").Value))
                        If Ret Then
                            ResultatTransec = "Erreur rencontrée pendant l'envoi internet : " & Ret
                            Log("Erreur rencontrée pendant l'envoi internet : " & Ret)
                            ResultatTransecInt = 0
                            Ret = CDOinternetlogoutsmtp()
                            Ret = FISISV_INTERNETclose()
                            Cursor.Current = Cursors.Default
                            TransEcrireResultat()
                            exped.Close()
                            item.Close()
                            Exit Function
                        End If
                    Else
                        Dim Stream As IO.FileStream = IO.File.Open(item("ENV_BAL").Value & item("ENV_FICHIER").Value, IO.FileMode.Open)

                        ' field_1_40_11 auto calcul du nom de certificat à utiliser
                        ' contentDesc global taille max RFC : 72 +"/"+ 1 => 73 caracteres
                        Dim contentType As String = numeroflux
                        Dim envoiSmtp As New appelSmtpStructure

                        ' field_1_40_20 si cartetest on force le certif de test
                        If bloc1cps.Fields Is Nothing Then
                        ElseIf bloc1cps.Fields.Count >= 2 AndAlso Left(bloc1cps.Fields(2), 2) = "99" Then
                            carte_de_test = True
                        End If

                        ' Only this branch passes forcageCertif on to the send, as
                        ' certificatPEM_local, and asks for SESAM-Vitale enveloping with a .pkcs7
                        ' attachment.
                        Dim forcageCertif As Boolean = False
                        certificat = getCertificate_1_40_11(item, forcageCertif)
                        contentType = getContentDesc_1_40_11(contentType)

                        envoiSmtp.nomFichierJoint = "FISIsv1.pkcs7"
                        envoiSmtp.nomCertificat = certificat
                        envoiSmtp.certificatPEM_local = forcageCertif
                        envoiSmtp.adresseDestinataire = Trim(destinataire)
                        envoiSmtp.sujetMessage = Sujet
                        envoiSmtp.typeFichier = contentType
                        envoiSmtp.fluxATransmettre = Stream
                        envoiSmtp.certificatSesamVitale = True

                        If Not envoyerSMTP(envoiSmtp) Then
                            ResultatTransec = "Erreur rencontrée pendant l'envoi internet"
                            Log("Erreur rencontrée pendant l'envoi internet")
                            ResultatTransecInt = 0
                            Ret = FISISV_INTERNETclose()
                            Cursor.Current = Cursors.Default
                            TransEcrireResultat()
                            Stream.Close()
                            exped.Close()
                            item.Close()
                            Exit Function
                        End If
                        Stream.Close()
                    End If


                End If


                '--------------------------------------------------------------------------------
                ' Incrémenter les lots en envoi_lot
                ' erreur rencontrée la nuit qui sort du process : On error goto...

                On Error GoTo ErreurInternet

                ' On Error GoTo takes effect only when first reached and then stays active for the
                ' rest of the call, so errors in the sends of later files also jump to
                ' ErreurInternet.
                exped.MoveFirst()
                Do While Not exped.EOF
                    ' Lots are marked sent only after the send above succeeded. If a send fails,
                    ' the function exits before this point and the lots stay in state 5, so they
                    ' are picked up again on the next run. Every lot sharing this BAL and file is
                    ' updated, whatever its state or emitter.
                    exped.Edit()
                    exped("ENV_ETAT").Value = EtatLot.ETATLOT_ENVOYE
                    trans_nblots = trans_nblots + 1
                    exped("ENV_DATE_ENVOI").Value = Today & " " & TimeOfDay
                    exped("ENV_RSS_SUJET").Value = Sujet
                    ' The destination is stored as held here, without the Trim applied when
                    ' sending.
                    exped("ENV_RSS_DEST").Value = destinataire
                    ' A null NB_TRANS counts as 0, so the first send stores 1.
                    exped("NB_TRANS").Value = NullDonneZero(exped.Fields("NB_TRANS")) + 1
                    exped.Update()

                    Log("Envoi " & IIf(icompression = 1, "compressé ", "") & "internet lot=" & exped("ENV_CODE").Value & " Numéro envoi=" & exped("NB_TRANS").Value & " Praticien=" & nocps & " from=" & Transmit.GetBALSesamVitale(identtableprat) & " Message=" & Sujet & " Destinataire=" & destinataire & " Contenu=" & numeroflux & suffixe_compression)
                    exped.MoveNext()
                Loop
                exped.Close()
                exped = Nothing
            End If

            item.MoveNext()
        Loop
        item.Close()
        item = Nothing
        Cursor.Current = Cursors.Default
        ResultatTransec = "Transmission effectuée correctement"
        ResultatTransecInt = -1
        TransEcrireResultat()
        INTERNETEnvoyerFichiers = True
        Exit Function

ErreurInternet:
        ' msgbox : nature erreur
        ' log : fichier errorlib
        ' exit function
        ResultatTransec = "ERREUR programme : " & ErrorToString()
        ResultatTransecInt = 0
        TransEcrireResultat()
        Log("ERREUR programme : " & ErrorToString())
        Cursor.Current = Cursors.Default
        Ret = FISISV_INTERNETclose()
        annulerTransaction()

        '=========================================================================================================
        INTERNETEnvoyerFichiers = False

    End Function

    Private Sub annulerTransaction()
        Try
            DAODBEngine_definst.Rollback()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same split as the sending code: null or 1 is an FSE, any other invoice type is a
    ''' DRE.
    ''' </summary>
    Public Function isDRE(ByRef rs As Recordset) As Boolean
        Dim flagDRE As Boolean

        If IsDBNull(rs.Fields("ENV_TYPE_FACTURE").Value) Then
            flagDRE = False
        Else
            If rs.Fields("ENV_TYPE_FACTURE").Value = 1 Then
                flagDRE = False
            Else
                flagDRE = True
            End If
        End If

        Return flagDRE

    End Function

    ''' <summary>
    ''' Chooses the certificate name by invoice type: null or 1 is AMO, any other value is AMC.
    ''' forcageCertificat is only ever set to True here, so the caller must pass False.
    ''' </summary>
    Public Function getCertificate_1_40_11(ByRef rs As Recordset, ByRef forcageCertificat As Boolean) As String
        ' paramétrage en dur des certificats

        Dim certificat As String
        Dim sPath As String
        Dim sCertifAMC As String
        Dim bytesize As Integer

        ' si ssv ou carte test alors tester le forcage
        If encoursagrement = 1 Or carte_de_test Then
            ' In agreement mode or with a test card, non-empty FORCAGE_DEBUG entries override the
            ' fixed debug names and set forcageCertificat.
            sPath = Space(255)
            bytesize = GetPrivateProfileString("FORCAGE_DEBUG", "certificatAMO", "", sPath, 255, tcecini)
            If bytesize > 0 Then
                sPath = Left(sPath, bytesize)
                sPath = Trim(sPath)
            Else
                sPath = ""
            End If

            sCertifAMC = Space(255)
            bytesize = GetPrivateProfileString("FORCAGE_DEBUG", "certificatAMC", "", sCertifAMC, 255, tcecini)
            If bytesize > 0 Then
                sCertifAMC = Left(sCertifAMC, bytesize)
                sCertifAMC = Trim(sCertifAMC)
            Else
                sCertifAMC = ""
            End If

            ' Without an override, a fixed debug name is used for each type.
            If IsDBNull(rs.Fields("ENV_TYPE_FACTURE").Value) Then
                If sPath.Length > 0 Then
                    forcageCertificat = True
                    certificat = sPath
                Else
                    certificat = "amo_pj.vn@debug.rss.fr"
                End If
            Else
                If rs.Fields("ENV_TYPE_FACTURE").Value = 1 Then

                    If sPath.Length > 0 Then
                        forcageCertificat = True
                        certificat = sPath
                    Else
                        certificat = "amo_pj.vn@debug.rss.fr"
                    End If
                Else
                    If sCertifAMC.Length > 0 Then
                        forcageCertificat = True
                        certificat = sCertifAMC
                    Else
                        certificat = "amc_pj.vn@debug.rss.fr"
                    End If
                End If
            End If ' test type facture
        Else
            ' Outside agreement and test-card mode, the ini forcing is ignored and the production
            ' names are used.
            If IsDBNull(rs.Fields("ENV_TYPE_FACTURE").Value) Then
                certificat = "amo_pj.reel@reel.rss.fr"
            Else
                If rs.Fields("ENV_TYPE_FACTURE").Value = 1 Then
                    certificat = "amo_pj.reel@reel.rss.fr"
                Else
                    certificat = "amc_pj.reel@reel.rss.fr"
                End If
            End If
        End If ' fin cas reel

        Return certificat
    End Function

    ''' <summary>
    ''' Same rule as the contentDesc suffix in INTERNETEnvoyerFichiers: an empty compression suffix
    ''' gives /K, otherwise the suffix followed by K.
    ''' </summary>
    Public Function getContentDesc_1_40_11(contentDesc As String) As String
        If suffixe_compression = "" Then
            Return contentDesc & "/K"
        Else
            Return contentDesc & suffixe_compression & "K"
        End If

    End Function

    Public Function CDOinternetloginsmtp(ByRef nocps) As Boolean

        CDOinternetloginsmtp = False
    End Function

    Public Function CDOinternetlogoutsmtp() As Boolean
        CDOinternetlogoutsmtp = False
    End Function

    Public Function CDOinternetsend(ByRef repnocps, ByRef dest, ByRef Sujet, ByRef Typeetsuffixe_compression, ByRef fichier) As Boolean
        CDOinternetsend = False
    End Function

    ''' <summary>
    ''' Each 3 input characters become 4 output characters. Empty input gives an empty string.
    ''' </summary>
    Public Function Base64Encode(ByRef inData) As Object
        'Chars, where the  output-index is the input-index. '
        Const CB64 = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"
        Dim cOut As Object
        Dim sOut As String = ""

        ' Translate via table. '
        Dim I As Integer
        For I = 1 To Len(inData) Step 3
            Dim nGroup, pOut As Object
            ' Each group is 24 bits And represents 3 chars. '
            nGroup = &H10000 * Asc(Mid(CStr(inData), I, 1)) + &H100 * MyASC(Mid(CStr(inData), I + 1, 1)) + MyASC(Mid(CStr(inData), I + 2, 1))
            ' Break the group up into 4 blocks of 6 bits. '
            ' 24 bits → 4 sextets of 6-bits, each          '
            ' becomes an index into the BASE64 map.       '
            pOut = Oct(nGroup)
            ' The 24-bit group is written as 8 octal digits; each pair of digits holds 6 bits.
            ' Example: "Man" is &H4D616E, octal 23260556. The pairs 23, 26, 05 and 56 are 19, 22,
            ' 5 and 46, which gives "TWFu".
            pOut = New String("0"c, 8 - Len(pOut)) & pOut
            cOut = Mid(CB64, CInt("&o" & Mid(pOut, 1, 2)) + 1, 1) + Mid(CB64, CInt("&o" & Mid(pOut, 3, 2)) + 1, 1) + Mid(CB64, CInt("&o" & Mid(pOut, 5, 2)) + 1, 1) + Mid(CB64, CInt("&o" & Mid(pOut, 7, 2)) + 1, 1)
            sOut += cOut
        Next I
        ' Pad the result if necessary...
        Select Case Len(inData) Mod 3
            ' Missing characters in the last group were read as 0 by MyASC; their output
            ' characters are replaced by "=".
            Case 1 : sOut = Left(sOut, Len(sOut) - 2) + "=="
            Case 2 : sOut = Left(sOut, Len(sOut) - 1) + "="
        End Select
        Base64Encode = sOut
    End Function

    Public Function Base64Decode(ByVal base64String As Object) As Object
        'Chars, where the Base64 Value is the Array Index   '
        Const CB64 = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/"
        Dim dOut As String = ""
        Dim cOut As String
        ' Returns an empty string for input whose length is not a multiple of 4, after CR/LF, tabs
        ' and spaces are removed.
        Base64Decode = vbNullString
        ' Check for 0 Len And for mod 4 '
        base64String = Replace(CStr(base64String), vbCrLf, "")
        base64String = Replace(CStr(base64String), vbTab, "")
        base64String = Replace(CStr(base64String), " ", "")

        Dim padding, B64, I As Object

        B64 = Len(base64String)

        If (B64 Mod 4) <> 0 Then
            MsgBox("Erreur 1, Base64Decode")
            Base64Decode = ""
            Exit Function
        End If
        Dim J, nGroup, pOut, sOut As Object
        For I = 1 To B64 Step 4
            ' Each Of the 4 chars (4 times 6 bits), after Base64 translation, Is '
            ' packed together into 3 Bytes (3 times 8 bits)                      '
            padding = 3
            nGroup = 0
            For J = 0 To 3
                cOut = Mid(CStr(base64String), I + J, 1)

                ' Each "=" lowers the number of bytes kept from this group and counts as 0 bits.
                If cOut = "=" Then ' Position ' of that padding Char.
                    padding = padding - 1
                    pOut = 0
                Else
                    pOut = InStr(1, CB64, cOut) - 1
                End If
                ' A character outside the alphabet raises error 2 rather than returning an empty
                ' string.
                If pOut = -1 Then
                    Err.Raise(2, "Base64Decode", "Bad character In Base64 string.")
                    Exit Function
                End If
                ' Repack 6-bit values, into one 24-bit, 4-byte value. '
                nGroup = 64 * nGroup + pOut
            Next J
            nGroup = Hex(nGroup)
            nGroup = New String("0"c, 6 - Len(nGroup)) & nGroup
            ' Example: "TWE=" gives 19, 22, 4 and 0, so group &H4D6100. The "=" keeps 2 bytes,
            ' giving "Ma".
            sOut = Chr(CByte("&H" & Mid(nGroup, 1, 2))) & Chr(CByte("&H" & Mid(nGroup, 3, 2))) & Chr(CByte("&H" & Mid(nGroup, 5, 2)))
            ' Yield the group up to three expanded 8-bit bytes. '
            dOut = dOut & Left(CStr(sOut), CInt(padding))
        Next I

        Base64Decode = dOut
        Exit Function
    End Function

    ''' <summary>
    ''' Returns 0 for an empty string so the last, partial group of Base64Encode can be built.
    ''' </summary>
    Public Function MyASC(ByRef OneChar) As Object
        If OneChar = "" Then
            MyASC = 0
            Exit Function
        End If
        MyASC = Asc(OneChar)
    End Function
End Module
