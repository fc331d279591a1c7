' Runs one transmission session and builds the mailbox folder paths it uses, driven by settings
' read from and written to the tcecini INI file. Transmission is the entry point: it checks the
' blocking flags, the demo mode and the test mode, and moves the mail settings into the
' per-practitioner section of fisisv32.ini. For the Internet protocol it then calls the mailbox
' check, file generation, transfer and ARL/RSP processing routines in a fixed order, and finally
' prints a summary. The public counters, logfenoption and the RSP state are shared with those
' routines: Transmission zeroes them at the start and reads them at the end. Any failure writes a
' "last send not OK" record to the INI file.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Public Module Transmit
    ''' <summary>
    ''' Set to True when a run starts and back to False before montrerLogTransmission is called at
    ''' each exit point that ends with that call, so the log window knows whether a transmission is
    ''' in progress.
    ''' </summary>
    Public logfenoption As Boolean

    Public rsparapprocher() As Integer
    Public RSStest As Integer
    Public RSScentretest As String
    'UPGRADE_WARNING: Le type de l'objet iCompression a été modifié de Integer à Short
    Public icompression As Short
    Public suffixe_compression As String
    'UPGRADE_WARNING: Le type de l'objet iDelaiRetransSiPasARL a été modifié de Integer à Short
    Public iDelaiRetransSiPasARL As Short
    'UPGRADE_WARNING: Le type de l'objet iNbMaxTransLot a été modifié de Integer à Short
    Public iNbMaxTransLot As Short
    ''' <summary>
    ''' Transmission zeroes trans_nblots and every counter from trans_nbarl to
    ''' trans_nbficenattentedansconv before a run, and reads them back to build its final log line
    ''' and summary box.
    ''' </summary>
    Public trans_nblots As Integer
    Public trans_nblotsPJ As Integer
    Public trans_nbarl As Integer
    Public trans_nbrsp As Integer
    Public trans_nbArlRR As Integer
    Public trans_nblotsssarl As Integer
    Public trans_nbnotifnr As Integer
    Public trans_nberreurtrait As Integer
    Public trans_nbficnormesrecus As Integer
    Public trans_nbficnormesrejetes As Integer
    Public trans_nbconvtraites As Integer
    Public trans_nbregrouptraites As Integer
    Public trans_nbficnormesnontraites As Integer
    Public trans_nbficenattentedansconv As Integer
    Public ResultatTransec As String
    Public ResultatTransecInt As Short
    'UPGRADE_WARNING: Le type de l'objet iARLTraites a été modifié de Integer à Short
    Private iARLTraites As Short

    ''' <summary>
    ''' Returns the first eight characters of identfac with a trailing backslash, so "12345678901"
    ''' gives "12345678\" and an empty identfac gives just "\". The coderegime argument has no
    ''' effect on the result.
    ''' </summary>
    Function TransCheminBAL(ByVal identfac As String, ByVal coderegime As String) As String
        Dim strBAL As String

        Dim regime As New VB6.FixedLengthString(1)

        regime.Value = VB.Left(coderegime, 1)

        strBAL = VB.Left(identfac, 8)
        If VB.Right(strBAL, 1) <> "\" Then strBAL = strBAL & "\"
        TransCheminBAL = strBAL

    End Function

    ''' <summary>
    ''' Makes sure the mailbox folder exists. Any error raised along the way, such as a parent
    ''' folder that does not exist (MkDir builds only the last level), jumps to erreur_dir.
    ''' </summary>
    Function TransCreeBAL(ByVal bal As String)
        On Error GoTo erreur_dir

        ' Si le chemin fourni par TransGetBALPath contient un dernier "\" (ce qui est souvent le cas)
        ' on le supprime pour pouvoir appeler Dir qui, contrairement à MkDir, ne veut pas du "\"
        ' à la fin. Sinon, on utilise le chemin reçu comme argument... MkDir ou Dir sont tolérants.
        If Mid(bal, Len(bal), 1) = "\" Then
            ' Dir is given the path without its last character, so "X\BAL\" is checked as "X\BAL".
            ' MkDir runs only when Dir returns an empty string, which means the folder was not
            ' found.
            If Dir(Mid(bal, 1, Len(bal) - 1), vbDirectory) = "" Then
                MkDir(bal)
            End If
        Else
            ' Pas de traçage du répertoire BAL créé : c'est très bateau pour rien !
            If Dir(bal, vbDirectory) = "" Then
                MkDir(bal)
            End If
        End If

        Exit Function

' The user first sees a critical message box, and then the same text is thrown as an exception, so
' the caller's run stops even after the user has clicked OK.
erreur_dir:
        MsgBox("Impossible de créer le répertoire boite aux lettres '" & bal & "'.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "TransCAM")
        ' Pas de traçage du répertoire BAL créé : c'est très bateau pour rien !
        Throw New Exception("Impossible de créer le répertoire boite aux lettres '" & bal & "'.")
    End Function

    ''' <summary>
    ''' Builds the outgoing mailbox path as balpath + eight characters of regroup + baloutpath. For
    ''' example, with both settings at their defaults and regroup "ABCDEFG12345678X", Mid(regroup,
    ''' 8, 8) is "12345678" and the result is "C:\TransCAM\BAL\12345678\Out\".
    ''' </summary>
    Function TransGetBALPath(ByVal regroup As String, ByVal lCodeRegime As Integer) As String
        Dim balpath As String
        Dim balpathcut As New VB6.FixedLengthString(255)
        Dim longstr As Integer
        Dim longstrcut As Integer
        Dim lancementtransmission As Integer

        Dim baloutcut As String
        Dim baloutpath As String
        Dim baloutcut2 As New VB6.FixedLengthString(255)

        baloutcut2.Value = ""
        ' GetPrivateProfileString returns the number of characters it copied. Left with that count
        ' cuts away the rest of the 255-character buffer before the value is trimmed.
        longstrcut = declare32.GetPrivateProfileString("outbox", "baloutpath", "Out\", baloutcut2.Value, 255, tcecini) 'bal spécifique par logiciel
        baloutpath = VB.Trim(VB.Left(baloutcut2.Value, longstrcut))

        ' The trailing backslash is forced here so that the concatenation below always separates
        ' the path parts with one backslash.
        If VB.Right(baloutpath, 1) <> "\" Then baloutpath = baloutpath & "\"

        ' Characters 8 to 15 of regroup name the subfolder. A regroup shorter than 15 characters
        ' gives a shorter name, or an empty one.
        baloutcut = Mid(regroup, 8, 8) & "\" & baloutpath

        ' The base mailbox root is read in the same way from the general section, and it also gets
        ' a trailing backslash.
        longstrcut = declare32.GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", balpathcut.Value, 255, tcecini)
        balpath = VB.Trim(VB.Left(balpathcut.Value, longstrcut))
        If VB.Right(balpath, 1) <> "\" Then balpath = balpath & "\"

        balpath = balpath & baloutcut
        TransGetBALPath = balpath
    End Function

    ''' <summary>
    ''' Opens the ARL viewer for one billing sheet. When only a lot number is known (codeFSE = 0),
    ''' the sheet code is first looked up in stockage_des.
    ''' </summary>
    Public Sub TransVisuARL(ByVal codeFSE As Integer, Optional ByVal codeLOT As Object = Nothing) 'UPGRADE_NOTE: l'argument codeLOT a été mis à niveau vers Variant. Clic pour plus d'informations.
        Dim rs As DAO.Recordset
        ' Errors are ignored from here on. If the lookup fails or finds no row, codeFSE stays at 0
        ' and the viewer is still opened with that value.
        On Error Resume Next

        If codeFSE = 0 And Not IsDBNull(codeLOT) Then
            rs = bdd.OpenRecordset("select SDES_CODE, SDES_NO_LOT from stockage_des where SDES_NO_LOT = " & Val(NullDonneZero(codeLOT)), DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not rs.EOF Then
                codeFSE = rs.Fields("SDES_CODE").Value
            End If
            rs.Close()
            rs = Nothing
        End If
        ' The viewer gets its sheet code through the shared lFSEvisuARL, so this value must be set
        ' before visualiser_ARL is called.
        lFSEvisuARL = codeFSE
        interface_librairie.visualiser_ARL()
    End Sub

    ''' <summary>
    ''' Runs one complete transmission. bJeCause only decides whether the final summary box is shown
    ''' (when it is non-zero).
    ''' </summary>
    Sub Transmission(ByRef bJeCause As Short) 'True si lancée avec Ctrl 3
        Dim atraiter As Boolean
        Dim aa As String
        Dim reponse As Integer
        Dim params As String
        Dim RS As DAO.Recordset
        ' Remettre à zéro la table de stockage des DREs issus des RSP
        RSP.RSP_dre_annulation_a_generer = False
        Erase RSP.rsp_courant.RSPtabdre
        Dim strDate As Date
        ' The start time is kept so that the total duration can be compared with the purge limit
        ' after the transfers.
        strDate = Now

        Dim inifile As String
        Dim section As String
        Dim cle As String
        Dim resultat As Integer
        Dim msgtext As String
        Dim Rs1 As DAO.Recordset
        Dim noidentfacnoidentnat As String

        Dim seq As String
        Dim valeur As String
        Dim septmoisAvant As String
        Dim longstr As Integer
        Dim faireArlRR As String
        Dim servername As String
        Dim serverpath As String
        Dim localpath As String
        Dim user As String
        Dim pwd As String
        Dim passif As Short

        section = "ParamEnv"
        seq = "premierlancement140"

        ' The first-launch flag defaults to 1 when it is missing. It is set to 0 once, so later
        ' runs skip this step.
        If declare32.GetPrivateProfileint(section, seq, 1, tcecini) = 1 Then ' c'est notre premier lancement de la 140 (valeur par défaut : 1)
            section = "ParamEnv"
            seq = "premierlancement140"
            valeur = "0"
            resultat = declare32.WritePrivateProfileString(section, seq, valeur, tcecini)
        End If

        section = "RSS"
        seq = "ATTENTION_VIRUS"
        ' A non-zero ATTENTION_VIRUS flag blocks the run. Only a "Yes" answer clears the flag and
        ' lets the run go on; any other answer ends the run without a failure record.
        If declare32.GetPrivateProfileint(section, seq, 0, tcecini) <> 0 Then 'la transmission est bloquée car un virus a été détecté
            interface_librairie.montrerMessageAttente(False)
            msgtext = "ATTENTION" & vbCrLf & vbCrLf
            msgtext = msgtext & "Un virus a été détecté dans vos envois ultérieurs. Vous devez interrompre toute télétransmission tant que votre poste n'a pas été décontaminé." & vbCrLf & vbCrLf
            msgtext = msgtext & "Confirmez-vous que votre poste a été décontaminé ?"
            reponse = MsgBox(msgtext, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2, "TransCAM")
            If reponse <> MsgBoxResult.Yes Then
                reponse = MsgBox("Vous ne pouvez pas télétransmettre tant que votre poste n'est pas décontaminé : abandon de la transmission.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "TransCAM")
                Exit Sub
            End If
            section = "RSS"
            seq = "ATTENTION_VIRUS"
            valeur = "0"
            resultat = declare32.WritePrivateProfileString(section, seq, valeur, tcecini)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


        ' Lecture du no de facturation de l'utilisateur
        RS = bdd.OpenRecordset("select noidentfac, cleidentfac, noidentnat from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not RS.EOF Then aa = RS.Fields("noidentfac").Value & RS.Fields("cleidentfac").Value Else aa = ""
        ' The reception cleanup uses the first row's billing number and runs only when a row was
        ' found.
        If aa <> "" Then Delete_ReceptionARL_sansFichiers_parpraticien(RS.Fields("noidentfac").Value)

        ' Version de démonstration : pas de télétransmission, sauf pour les numéros de test (99 ou 00)
        If G_modedemonstration = True Then
            ' In demonstration mode, only billing numbers that start with 99 or 00 may transmit.
            If Left(aa, 2) <> "99" And Left(aa, 2) <> "00" Then
                interface_librairie.montrerMessageAttente(False)
                Cursor.Current = declare32.vbnormal
                reponse = MsgBox("Version de démonstration : vous ne pouvez pas télétransmettre.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "TransCAM - Version de démonstration")
                RS.Close()
                RS = Nothing
                Exit Sub
            End If
        End If

        ' The two literals compared here always differ in their first eight characters, so the
        ' warning depends only on a protocol other than 0 and a non-zero RSStest. Answering No
        ' ends the run.
        If iprotocole <> 0 And RSStest <> 0 And UCase(VB.Left("TRNW3E0J0212", 8)) <> "TESTCNDA" Then
            interface_librairie.montrerMessageAttente(False)
            reponse = MsgBox("ATTENTION : " & vbCrLf & vbCrLf & "Vous êtes actuellement en mode TEST : vous ne devez transmettre que des factures de TEST. " & vbCrLf & "N'oubliez pas de revenir en mode normal quand vos tests seront terminés..." & vbCrLf & vbCrLf & "Voulez-vous continuer ?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "TransCAM")
            If reponse = MsgBoxResult.No Then
                Cursor.Current = declare32.vbnormal
                RS.Close()
                RS = Nothing
                Exit Sub
            End If
        End If

        resultat = Fisisv32.FISISV_VersionNumber()

        ' The counters are zeroed only after every early exit above, so a run that is cancelled
        ' earlier leaves the previous run's totals in place.
        trans_nblots = 0
        trans_nbarl = 0
        trans_nbrsp = 0
        trans_nbArlRR = 0
        trans_nblotsssarl = 0
        trans_nbnotifnr = 0
        trans_nberreurtrait = 0
        trans_nbficnormesrecus = 0
        trans_nbficnormesrejetes = 0
        trans_nbconvtraites = 0
        trans_nbregrouptraites = 0
        trans_nbficnormesnontraites = 0
        trans_nbficenattentedansconv = 0

        logfenoption = True

        ' For any protocol other than 2, the mail settings are copied into fisisv32.ini under
        ' section "0" + billing number + key, and the protocol is switched to 2, both in the INI
        ' file and in memory. The Select below therefore takes the Internet branch. If no
        ' practitioner row exists, nothing changes.
        If iprotocole <> 2 Then
            If Not RS.EOF Then

                If iprotocole = 1 Then
                    ' Protocol 1 reads its settings from rss.ini under "0" + the national number.
                    ' Any other protocol reads them from fisisv32.ini under "WS_0" + billing
                    ' number + key.
                    section = "0" & videsinull(RS.Fields("noidentnat"))
                    inifile = "rss.ini"
                Else
                    section = "WS_0" & videsinull(RS.Fields("noidentfac")) & videsinull(RS.Fields("cleidentfac"))
                    inifile = "fisisv32.ini"
                End If

                params = "fisisv32.ini"

                ' This is the target section. For example, billing number "12345678" with key "9"
                ' gives "0123456789".
                noidentfacnoidentnat = "0" & videsinull(RS.Fields("noidentfac")) & videsinull(RS.Fields("cleidentfac"))

                ' A 255-space buffer is reused for every read. Each write keeps only the first
                ' resultat characters, so a value left over from a longer earlier read is not
                ' carried into the next key.
                valeur = Space(255)
                seq = "SmtpServer"

                resultat = declare32.GetPrivateProfileString(section, seq, "smtp.sante.wanadoo.fr", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "SmtpServer", VB.Left(valeur, resultat), params)


                resultat = declare32.GetPrivateProfileString(section, "Pop3Server", "pop.sante.wanadoo.fr", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "Pop3Server", VB.Left(valeur, resultat), params)
                resultat = declare32.GetPrivateProfileString(section, "Pop3Login", "pop.sante.wanadoo.fr", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "Pop3Login", VB.Left(valeur, resultat), params)

                resultat = declare32.GetPrivateProfileString(section, "Pop3Login.inactif", "", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "Pop3Login.inactif", VB.Left(valeur, resultat), params)

                resultat = declare32.GetPrivateProfileString(section, "Pop3Password", "", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "Pop3Password", VB.Left(valeur, resultat), params)
                resultat = declare32.GetPrivateProfileString(section, "MailAddr", "", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "MailAddr", VB.Left(valeur, resultat), params)
                resultat = declare32.GetPrivateProfileString(section, "LocalHost", "localhost", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "LocalHost", VB.Left(valeur, resultat), params)
                resultat = declare32.GetPrivateProfileString(section, "Smtpport", "25", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "Smtpport", VB.Left(valeur, resultat), params)

                ' Because Option Strict is off, the Boolean default is converted to the string
                ' "False" when no Smtplogin value exists.
                resultat = declare32.GetPrivateProfileString(section, "Smtplogin", False, valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "Smtplogin", VB.Left(valeur, resultat), params)
                resultat = declare32.GetPrivateProfileString(section, "Smtpuser", "", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "Smtpuser", VB.Left(valeur, resultat), params)
                resultat = declare32.GetPrivateProfileString(section, "Smtppassword", "", valeur, 255, inifile)
                resultat = declare32.WritePrivateProfileString(noidentfacnoidentnat, "Smtppassword", VB.Left(valeur, resultat), params)

                section = "ParamEnv"
                seq = "protocole"
                valeur = "2"
                ' Once protocol 2 is saved here, later runs skip this migration block.
                resultat = declare32.WritePrivateProfileString(section, seq, valeur, tcecini)
                iprotocole = 2
            End If
        End If

        RS.Close()
        RS = Nothing

        ' Only protocol 2 does any transfer. Protocols 1 and 3 jump to the failure record. Any
        ' other value logs the problem and leaves the Sub without writing that record.
        Select Case iprotocole
            Case 1 'RSS
                MessageBox.Show("Erreur, pas de Transmission 1.40.12 avec RSS. Mettez à jour vos paramètres de transmission!")
                GoTo fermebdd
            Case 2 'Internet
                ' FO n°696 : affichage log si paramétré
                section = "options"
                seq = "logfenetre"
                ' The wait message is shown only when options/logfenetre is 0 (the default). The
                ' same test is repeated before each stage below.
                If declare32.GetPrivateProfileint(section, seq, 0, tcecini) = 0 Then
                    interface_librairie.afficherMessageAttente("Démarrage de la transmission, protocole=Internet")
                    Application.DoEvents()
                    'UPGRADE_ISSUE: L'objet App de nature Screen n'a pas été mis à niveau. Clic pour plus d'informations.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If

                Log(("Démarrage de la transmission, protocole=Internet"))

                ' FO n°696 : affichage log si paramétré
                section = "options"
                seq = "logfenetre"
                If declare32.GetPrivateProfileint(section, seq, 0, tcecini) = 0 Then
                    interface_librairie.afficherMessageAttente("Verification BAL")
                    Application.DoEvents()
                    'UPGRADE_ISSUE: L'objet App de nature Screen n'a pas été mis à niveau. Clic pour plus d'informations.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If

                ' The stages must run in this order: mailbox check, file generation, Internet
                ' transfer, incoming ARL/RSP processing, non-delivery notifications, rejects
                ' display, then temp-file cleanup. Each stage works on what the stage before it
                ' left in the mailboxes.
                TransVerifBAL()
                Log(("BAL vérifiées, protocole=Internet"))

                ' FO n°696 : affichage log si paramétré
                section = "options"
                seq = "logfenetre"
                If declare32.GetPrivateProfileint(section, seq, 0, tcecini) = 0 Then
                    interface_librairie.afficherMessageAttente("Génération fichiers")
                    Application.DoEvents()
                    'UPGRADE_ISSUE: L'objet App de nature Screen n'a pas été mis à niveau. Clic pour plus d'informations.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If
                TransGenerationFichiers(bJeCause)
                ' FO n°696 : affichage log si paramétré
                section = "options"
                seq = "logfenetre"
                If declare32.GetPrivateProfileint(section, seq, 0, tcecini) = 0 Then
                    interface_librairie.afficherMessageAttente("Transferts Internet")
                    Application.DoEvents()
                    'UPGRADE_ISSUE: L'objet App de nature Screen n'a pas été mis à niveau. Clic pour plus d'informations.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If

                ' lancement de FISISV32
                section = "Internet"
                seq = "pasdelancementinternet"

                If declare32.GetPrivateProfileint(section, seq, 0, tcecini) = 0 Then
                    ' Only the transfer call is guarded: an error inside it jumps to fermebdd and
                    ' records the run as failed. Default error handling comes back right after the
                    ' call.
                    On Error GoTo fermebdd
                    INTERNETTransferts(bJeCause)
                    On Error GoTo 0
                Else
                    ' With pasdelancementinternet set to a non-zero value, no transfer is made,
                    ' but the steps that follow still process whatever is already in the
                    ' mailboxes.
                    MsgBox("ATTENTION : Lancement internet désactivé dans le .INI !!", MsgBoxStyle.OkOnly, "TransCAM")
                End If

                ' si la durée de transmission dépasse le maximum paramétré, on propose une purge
                If DateDiff(DateInterval.Second, strDate, Now) > declare32.GetPrivateProfileint("purge", "dureetrans", 360, tcecini) Then
                    Log(("Durée de transmission max dépassée ... proposition de purge"))
                    resultat = declare32.WritePrivateProfileString("purge", "purgeafaire", "1", tcecini)
                End If

                ' FO n°696 : affichage log si paramétré
                section = "options"
                seq = "logfenetre"
                If declare32.GetPrivateProfileint(section, seq, 0, tcecini) = 0 Then
                    interface_librairie.afficherMessageAttente("Traitement des ARLs et RSPs")
                    Application.DoEvents()
                    'UPGRADE_ISSUE: L'objet App de nature Screen n'a pas été mis à niveau. Clic pour plus d'informations.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If

                ' atraiter is passed ByRef, starting from False, to the ARL/RSP routine.
                atraiter = False
                TransTraiterTousARLetRSP_BALin(atraiter)

                ' FO n°696 : affichage log si paramétré
                section = "options"
                seq = "logfenetre"
                If declare32.GetPrivateProfileint(section, seq, 0, tcecini) = 0 Then
                    interface_librairie.afficherMessageAttente("Traitement des notifications de non remise")
                    Application.DoEvents()
                    'UPGRADE_ISSUE: L'objet App de nature Screen n'a pas été mis à niveau. Clic pour plus d'informations.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                End If
                ' False is passed so that the NIR files are not processed in this pass.
                TransTraiterTousANRetService_BALerr(False) 'on ne traite pas les nir

                interface_librairie.montrerMessageAttente(False)
                RSPAfficherRejets()
                TransKillTempNoname()
            Case 3 'Wanadoo Santé
                MessageBox.Show("Erreur, pas de Transmission 1.40.12 avec Wanadoo Santé. Mettez à jour vos paramètres de transmission!")
                GoTo fermebdd
            Case Else
                MsgBox("Le protocole utilisé pour la télétransmission n'a pas été paramétré correctement. Les transferts n'ont pas été effectués.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "TransCAM")
                Log("Le protocole utilisé pour la télétransmission n'a pas été paramétré correctement. Les transferts n'ont pas été effectués.")
                logfenoption = False
                interface_librairie.montrerLogTransmission("", logfenoption)
                Exit Sub
        End Select
        ' Convention files are processed after the Select, so only the Internet branch reaches
        ' this point. The other branches have all jumped or exited already.
        TransTraiterTousFichiersConvention_BALconv()

        RASdeconnexion()

        ' A short pause after the disconnect, before the wait message is closed and the summary is
        ' built.
        Wait(2)
        interface_librairie.montrerMessageAttente(False)

        Log("Fin de la transmission, lots=" & trans_nblots & ", arl=" & trans_nbarl & ", lots à réenvoyer=" & trans_nblotsssarl & ", lots non reçus=" & trans_nbnotifnr)

        msgtext = "Résultat de la transmission : " & vbCrLf & vbCrLf
        msgtext = msgtext & "Nombre de lots envoyés : " & trans_nblots & vbCrLf
        msgtext = msgtext & "Accusés de Réception Logiques (ARL) Reçus : " & trans_nbarl & "        " & vbCrLf
        msgtext = msgtext & "Signalement Paiement (RSP) Reçus : " & trans_nbrsp & "        " & vbCrLf & vbCrLf
        ' Lines for resend counts, processing errors and claim-report ARLs are added only when
        ' their count is above zero, so a clean run shows only the three main counts.
        If trans_nblotsssarl > 0 Then msgtext = msgtext & "Lots à réenvoyer (ARL non reçu dans les délais) : " & trans_nblotsssarl & "       " & vbCrLf
        If trans_nbnotifnr > 0 Then msgtext = msgtext & "Lots à réenvoyer (non reçus par le destinataire) : " & trans_nbnotifnr & "       " & vbCrLf
        If trans_nberreurtrait > 0 Then msgtext = msgtext & "Erreurs de traitement générées : " & trans_nberreurtrait & "       " & vbCrLf
        If trans_nbArlRR > 0 Then msgtext = msgtext & "ARLs de Rapport de Réclamation : " & trans_nbArlRR & "       " & vbCrLf
        ' The convention-file block appears when at least one of its six counters is non-zero, and
        ' then it lists all six, zeros included.
        If trans_nbficnormesrecus > 0 Or trans_nbficnormesrejetes > 0 Or trans_nbconvtraites > 0 Or trans_nbregrouptraites > 0 Or trans_nbficnormesnontraites > 0 Or trans_nbficenattentedansconv > 0 Then
            msgtext = msgtext & vbCrLf
            msgtext = msgtext & "Fichiers de conventions en provenance" & vbCrLf & "des organismes complementaires : " & vbCrLf
            msgtext = msgtext & vbCrLf
            msgtext = msgtext & "     Fichiers reçus : " & trans_nbficnormesrecus & "       " & vbCrLf
            msgtext = msgtext & "     Fichiers non traités : " & trans_nbficnormesnontraites & "       " & vbCrLf
            msgtext = msgtext & "     Fichiers rejetés (émetteur ou structure invalide) : " & trans_nbficnormesrejetes & "       " & vbCrLf
            msgtext = msgtext & vbCrLf
            msgtext = msgtext & "     Fichiers en attente de traitement : " & trans_nbficenattentedansconv & "       " & vbCrLf
            msgtext = msgtext & "     Fichiers de conventions traités : " & trans_nbconvtraites & "       " & vbCrLf
            msgtext = msgtext & "     Fichiers de regroupements traités : " & trans_nbregrouptraites & "       " & vbCrLf
        End If
        msgtext = msgtext & vbCrLf
        ' Without the shortcut flag the run ends silently. The totals are still in the log line
        ' above.
        If bJeCause <> 0 Then
            reponse = MsgBox(msgtext, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Transmission terminée")
        End If
        logfenoption = False
        interface_librairie.montrerLogTransmission("", logfenoption)
        Cursor.Current = declare32.vbnormal
        Exit Sub

        'on enregistre la date du dernier envoi, et on le marque comme non OK
fermebdd:
        interface_librairie.montrerMessageAttente(False)
        logfenoption = False
        interface_librairie.montrerLogTransmission("", logfenoption)
        Cursor.Current = declare32.vbnormal
        ' The timestamp is the current date and time joined as text with a space between them.
        aa = Today & " " & TimeOfDay
        section = "ParamEnv"
        seq = "dateheuredernierenvoi"
        resultat = declare32.WritePrivateProfileString(section, seq, aa, tcecini)
        aa = "Impossible d'ouvrir la fenêtre de transmission..."
        section = "ParamEnv"
        seq = "resultatdernierenvoi"
        resultat = declare32.WritePrivateProfileString(section, seq, aa, tcecini)
        aa = "0"
        section = "ParamEnv"
        seq = "dernierenvoiok"
        resultat = declare32.WritePrivateProfileString(section, seq, aa, tcecini)
        Application.DoEvents()
    End Sub

End Module
