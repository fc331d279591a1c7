' Runs the internet teletransmission for practitioners and holds small Base64 helpers.
' INTERNETTransferts walks the practitioner table and skips any row with no Pop3Login in
' fisisv32.ini. For each remaining row it opens the shared session once, logs into POP, calls
' INTERNETrecevoir to pull messages into the in-box and error box, and processes them. It then
' logs into SMTP, calls INTERNETEnvoyerFichiers to send pending lots and logs out. Each step
' reports through ResultatTransec/ResultatTransecInt and TransEcrireResultat, where -1 means
' success and 0 means failure. Option Compare Text makes the module's plain string comparisons
' case-insensitive.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module Internet
    ''' <summary>
    ''' Returns -1 when every practitioner row examined had a POP3 login, including the case of no
    ''' rows, and 0 otherwise or on any failure. bJeCause only controls whether message boxes are
    ''' shown to the user.
    ''' </summary>
    Public Function INTERNETTransferts(ByRef bJeCause As Short) As Short

        Dim retour As Integer, bOuvertInternet As Short
        Dim nocps As String, AucunCpsInternet As Short, nocpstraite As Short
        Dim lgPop3Login As Integer, lgPop3Password As Integer

        nocps = ""
        Dim sys_pop3 As New VB6.FixedLengthString(255)
        ' The wait cursor is reset to Default on every exit path below, because Cursor.Current
        ' stays set until changed.
        Cursor.Current = Cursors.WaitCursor

        ' Starts True and turns False at the first practitioner without a POP3 login, which makes
        ' the final result 0 even when other practitioners were transferred.
        AucunCpsInternet = True
        ' si aucun n'est géré internet on arrête
        nocpstraite = False
        Dim rs_cps As DAO.Recordset

        ' When "situationcourante" is nonzero (default 1), only the practitioner of the current
        ' card (vbcartecps.identtableprat) is selected. Otherwise all practitioner rows are
        ' selected, filtered on the billing identifier columns.
        If GetPrivateProfileint("ParamEnv", "situationcourante", 1, tcecini) Then
            rs_cps = bdd.OpenRecordset("select * from praticien where idps = " & vbcartecps.identtableprat & " and noidentfac <> null and cleidentfac <> null")
        Else
            rs_cps = bdd.OpenRecordset("select * from praticien where noidentfac <> null and cleidentfac <> null")
            'ASV 1.30 on traite tous les cabinets si gestion des centre de factu
        End If

        While Not (rs_cps.EOF)
            ' Concatenates the billing number and its key, for example "1234567" and "8" give
            ' "12345678". The ini section is that value prefixed with "0", i.e. "012345678".
            nocps = rs_cps.Fields("noidentfac").Value & rs_cps.Fields("cleidentfac").Value

            ' A null noidentnat stops the whole run with 0 before any internet step, even if
            ' earlier practitioners were already processed.
            If IsDBNull(rs_cps.Fields("noidentnat").Value) = True Then
                MsgBox("Enregistrement PRATICIEN non valide (Champ noidentnat invalide)" & vbCrLf & "Télétransmission IMPOSSIBLE" & vbCrLf & "Contactez le support technique TransCAM", MsgBoxStyle.Critical, "TransCAM")
                ResultatTransec = "Enregistrement PRATICIEN non valide (Champ noidentnat invalide), télétransmission IMPOSSIBLE : contactez le support technique TransCAM"
                ResultatTransecInt = 0
                Cursor.Current = Cursors.Default
                TransEcrireResultat()
                INTERNETTransferts = 0
                Exit Function

            End If

            'lecture paramètres internet dans FISIsv32.ini
            lgPop3Login = GetPrivateProfileString("0" & nocps, "Pop3Login", "", sys_pop3.Value, 255, "fisisv32.ini")

            lgPop3Password = GetPrivateProfileString("0" & nocps, "Pop3Password", "", sys_pop3.Value, 255, "fisisv32.ini")

            If lgPop3Login <> 0 Then
                nocpstraite = True
                If True Then
                    ' The session is opened only for the first practitioner that has a login.
                    ' Later practitioners reuse it, and it is closed once after the loop.
                    If Not bOuvertInternet Then
                        bOuvertInternet = True

                        ' With "logfenetre" at 0 the waiting form label is updated. DoEvents lets
                        ' it repaint during the long call, and the wait cursor is set again
                        ' afterwards.
                        If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                            Mmain.Log("TransCAM .... Transferts Internet Initialisation ....")
                            Formattente.Labattente.Text = "TransCAM .... Transferts Internet Initialisation ...."
                            Application.DoEvents()
                            Cursor.Current = Cursors.WaitCursor
                        End If
                        retour = FISISV_INTERNETinit()

                        ' 0 is success. -1 is a configuration failure, shown to the user only when
                        ' bJeCause is set. Any other code is logged with its value. Both failure
                        ' cases end the whole run with 0.
                        Select Case retour
                            Case 0
                            Case -1
                                If bJeCause Then
                                    Cursor.Current = Cursors.Default
                                    MsgBox("Impossible d'ouvrir une session internet. Vérifiez votre configuration.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "TransCAM")
                                    Mmain.Log("Impossible d'ouvrir une session internet. Vérifiez votre configuration.")
                                End If
                                ResultatTransec = "Impossible d'ouvrir une session internet. Vérifiez votre configuration."
                                ResultatTransecInt = 0
                                Cursor.Current = Cursors.Default
                                TransEcrireResultat()
                                INTERNETTransferts = 0
                                Exit Function
                            Case Else
                                ResultatTransec = "Erreur rencontrée dans INTERNET_init : " & retour
                                Mmain.Log("Erreur rencontrée dans INTERNET_init : " & retour)
                                ResultatTransecInt = 0
                                Cursor.Current = Cursors.Default
                                TransEcrireResultat()
                                INTERNETTransferts = 0
                                Exit Function
                        End Select

                    End If
                    If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                        Mmain.Log("TransCAM .... Transferts Internet login pop ....")
                        Formattente.Labattente.Text = "TransCAM .... Transferts Internet login pop ...."
                        Application.DoEvents()
                        Cursor.Current = Cursors.WaitCursor
                    End If


                    ' A nonzero return is a POP login failure. The session is closed and the
                    ' remaining practitioners are not processed.
                    retour = FISISV_INTERNETloginPOP(RecupRSSid(nocps))
                    If retour Then

                        retour = FISISV_INTERNETclose()
                        ResultatTransec = "Erreur de connexion POP, login=" & RecupRSSid(nocps)
                        ResultatTransecInt = 0
                        Cursor.Current = Cursors.Default
                        TransEcrireResultat()
                        Mmain.Log("Erreur de connexion POP, login=" & RecupRSSid(nocps))
                        INTERNETTransferts = 0
                        rs_cps.Close()
                        Exit Function
                    End If

                    If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                        Formattente.Labattente.Text = "TransCAM .... Transferts Internet Réception des fichiers : no de cps = " & nocps
                        Application.DoEvents()
                        Cursor.Current = Cursors.WaitCursor
                    End If

                    Mmain.Log("Réception des fichiers : no de cps = " & nocps)
                    ' INTERNETrecevoir returns -1 on success and 0 on failure. On failure it has
                    ' already logged out of POP, closed the session and written the result.
                    If INTERNETrecevoir(nocps, True) Then
                        ' POP is left before any processing and before the SMTP login, so only one
                        ' mailbox protocol is in use at a time.
                        retour = FISISV_INTERNETlogoutPOP()

                        If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                            Formattente.Labattente.Text = "TransCAM .... Traitement des ARL et RSP : no de cps = " & nocps
                            Application.DoEvents()
                            Cursor.Current = Cursors.WaitCursor
                        End If


                        Mmain.Log("Traitement des ARL et RSP : no de cps = " & nocps)
                        ' The in-box (ARL and RSP) is processed first, then the error box, before
                        ' anything new is sent.
                        Transmit.TransTraiterTousARLetRSP_BALin(True)

                        Mmain.Log("Traitement des messages de service et des ANR : no de cps = " & nocps)
                        '24/08/2007 Les ANR et Rss n'envoient plus d'ARs, il s'agit
                        'donc de récupérer systématiquement les messages dans la BALERR, quelque soit le RSS utilisé

                        Transmit.TransTraiterTousANRetService_BALerr(True)

                        ' With "utiliserCDO" set to 1, the CDO functions defined at the end of
                        ' this module are used. Each of them always returns False, so this branch
                        ' never reports a login failure.
                        If GetPrivateProfileint("options", "utiliserCDO", 0, tcecini) = 1 Then
                            retour = CDOinternetloginsmtp(RecupRSSid(nocps))
                            If retour Then

                                retour = FISISV_INTERNETclose()
                                ResultatTransec = "Erreur de connexion SMTP, login=" & RecupRSSid(nocps)
                                ResultatTransecInt = 0

                                Cursor.Current = Cursors.Default
                                TransEcrireResultat()

                                Mmain.Log("Erreur de connexion SMTP, login=" & RecupRSSid(nocps))
                                INTERNETTransferts = 0
                                rs_cps.Close()
                                Exit Function
                            End If
                        Else
                            retour = FISISV_INTERNETloginSMTP(RecupRSSid(nocps))
                            If retour Then
                                retour = FISISV_INTERNETclose()
                                ResultatTransec = "Erreur de connexion SMTP, login=" & RecupRSSid(nocps)
                                ResultatTransecInt = 0
                                Cursor.Current = Cursors.Default
                                TransEcrireResultat()

                                Mmain.Log("Erreur de connexion SMTP, login=" & RecupRSSid(nocps))
                                INTERNETTransferts = 0
                                rs_cps.Close()
                                Exit Function
                            End If
                        End If

                        If GetPrivateProfileint("options", "logfenetre", 0, tcecini) = 0 Then
                            Formattente.Labattente.Text = "TransCAM .... Envoi des fichiers : no de cps = " & nocps
                            Application.DoEvents()
                            Cursor.Current = Cursors.WaitCursor
                        End If

                        Mmain.Log("Envoi des fichiers : no de cps = " & nocps)

                        ' Any value other than -1 is treated as a send failure.
                        If INTERNETEnvoyerFichiers(nocps, True) <> -1 Then
                            ResultatTransec = "Erreur d'envoi des fichiers : no de cps = " & nocps
                            ResultatTransecInt = 0
                            Cursor.Current = Cursors.Default
                            TransEcrireResultat()

                            Mmain.Log("Erreur d'envoi des fichiers : no de cps = " & nocps)
                            INTERNETTransferts = 0
                            If GetPrivateProfileint("options", "utiliserCDO", 0, tcecini) = 1 Then
                                retour = CDOinternetlogoutsmtp()
                            Else
                                retour = FISISV_INTERNETlogoutSMTP()
                            End If
                            If Not bOuvertInternet Then retour = FISISV_INTERNETclose()
                            rs_cps.Close()
                            Exit Function
                        End If


                        Mmain.Log("Traitement des lots sans ARL " & nocps)

                        ' Runs only after a successful send. Its return value is stored in retour
                        ' and never checked.
                        retour = Transmit.TransTraiterLotsPraticienSansARL(nocps)

                    Else
                        ResultatTransec = "Erreur de réception des fichiers : no de cps = " & nocps
                        ResultatTransecInt = 0
                        Cursor.Current = Cursors.Default
                        TransEcrireResultat()

                        Mmain.Log("Erreur de réception des fichiers : no de cps = " & nocps)
                        INTERNETTransferts = 0
                        retour = FISISV_INTERNETlogoutPOP()
                        If Not bOuvertInternet Then retour = FISISV_INTERNETclose()
                        rs_cps.Close()
                        Exit Function
                    End If


                    ' SMTP is logged out for each practitioner, since the next one logs in with
                    ' its own RecupRSSid identifier.
                    If GetPrivateProfileint("options", "utiliserCDO", 0, tcecini) = 1 Then
                        retour = CDOinternetlogoutsmtp()
                    Else
                        retour = FISISV_INTERNETlogoutSMTP()
                    End If

                    Mmain.Log("Voir fichiers à mettre à jour " & nocps)

                    Transmit.transvoirfichiersamettreajour()

                    If Not bOuvertInternet Then retour = FISISV_INTERNETclose()
                End If
            Else
                ' A practitioner without a POP3 login is skipped but still forces the final result
                ' to 0.
                AucunCpsInternet = False
            End If

            rs_cps.MoveNext()
        End While

        ' nocps holds the last practitioner read, or "" when the query returned no rows.
        Mmain.Log("Déconnection Internet " & nocps)

        If bOuvertInternet Then retour = FISISV_INTERNETclose()


        rs_cps.Close()
        rs_cps = Nothing

        Cursor.Current = Cursors.Default

        If bJeCause Then
            If Not nocpstraite Then MsgBox("L'accès à internet n'a pas été paramétré correctement. Les transferts n'ont pas été effectués.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "TransCAM")
        End If
        If AucunCpsInternet Then
            INTERNETTransferts = -1
        Else
            INTERNETTransferts = 0
        End If
    End Function
    ''' <summary>
    ''' Builds the in-box and error-box folders for the practitioner and downloads the messages
    ''' addressed to it. Returns -1 on success or 0 after logging out of POP and closing the
    ''' session. bJeCause is not used here.
    ''' </summary>
    Public Function INTERNETrecevoir(ByRef nocps As String, ByRef bJeCause As Short) As Short
        Dim retour As Integer
        Dim boitearreceptionerreur As String, rep_boitearreception As String, rep_boitearreceptionerreur As String
        Dim path As New VB6.FixedLengthString(255)
        Dim rep As New VB6.FixedLengthString(255)
        Dim boitearreception As String, racineBAL As String
        Cursor.Current = Cursors.WaitCursor

        ' retour is the length copied into the 255-character buffer. Left(path.Value, retour)
        ' drops the buffer's padding before trimming.
        retour = GetPrivateProfileString("inbox", "balinpath", "In\", path.Value, 255, tcecini)
        boitearreception = Trim(Left(path.Value, retour))
        ' A trailing backslash is forced so that the folders can be joined by plain concatenation
        ' below.
        If Right(boitearreception, 1) <> "\" Then boitearreception = boitearreception & "\"
        'boitearreceptionerreur constitue la boite d'arrivée pour tous les messages
        retour = GetPrivateProfileString("RSS", "balerrpath", "Err\", path.Value, 255, tcecini)
        boitearreceptionerreur = Trim(Left(path.Value, retour))
        If Right(boitearreceptionerreur, 1) <> "\" Then boitearreceptionerreur = boitearreceptionerreur & "\"

        retour = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", rep.Value, 255, tcecini)
        rep_boitearreception = Trim(Left(rep.Value, retour))
        If Right(rep_boitearreception, 1) <> "\" Then rep_boitearreception = rep_boitearreception & "\"

        racineBAL = Transmit.TransGetRacineBAL(nocps, 1)
        If Right(racineBAL, 1) <> "\" Then racineBAL = racineBAL & "\"
        ' The base folder is copied here because the next line overwrites rep_boitearreception.
        ' For example, base "C:\TransCAM\BAL\", racine "X\" and in-box "In\" give
        ' "C:\TransCAM\BAL\X\In\", with "Err\" for the error box.
        rep_boitearreceptionerreur = rep_boitearreception
        rep_boitearreception = rep_boitearreception & racineBAL & boitearreception
        rep_boitearreceptionerreur = rep_boitearreceptionerreur & racineBAL & boitearreceptionerreur
        ' on ne clear pas la boite, le repérage sera fait par SE
        Dim IdentCps As String
        ' In replacement mode, mail for the replaced practitioner's identifiers is fetched instead
        ' of the card holder's.
        If moderemplacement = 1 Then
            IdentCps = identremplace & cleidentremplace
            Mmain.Log("Réception des fichier du PS : " & IdentCps & " (Mode remplacement)")
        Else
            IdentCps = nocps
            Mmain.Log("Réception des fichier du PS : " & IdentCps & " BAL : " & rep_boitearreception & " BALERR : " & rep_boitearreceptionerreur)
        End If

        ' 13.45.1 récupération sur la BAL erreur et la partie RSP du message
        Try
            ' 0 and -1 are both accepted as success; any other code is a failure. The filter
            ' passed is "SV/00000" followed by the practitioner identifier.
            retour = FISISV_INTERNETreceive(rep_boitearreception, rep_boitearreceptionerreur, "SV/00000" & IdentCps)
            If retour <> 0 And retour <> -1 Then

                retour = FISISV_INTERNETlogoutPOP()
                retour = FISISV_INTERNETclose()
                ResultatTransec = "Erreur de récupération des ARL et RSP"
                ResultatTransecInt = 0
                Cursor.Current = Cursors.Default
                TransEcrireResultat()

                Mmain.Log("Erreur de récupération des ARL et RSP")
                INTERNETrecevoir = 0
                Exit Function
            End If
        Catch ex As Exception
            Mmain.Log("Erreur de récupération des ARL et RSP " & ex.Message & vbCrLf & "Retour : " & retour)
            retour = FISISV_INTERNETlogoutPOP()
            retour = FISISV_INTERNETclose()
            ResultatTransec = "Erreur de récupération des ARL et RSP"
            ResultatTransecInt = 0
            Cursor.Current = Cursors.Default
            TransEcrireResultat()
            INTERNETrecevoir = 0
            Exit Function
        End Try

        Cursor.Current = Cursors.Default
        ResultatTransec = "Transmission effectuée correctement"
        ResultatTransecInt = -1
        TransEcrireResultat()
        INTERNETrecevoir = -1


    End Function

    ''' <summary>
    ''' Sends each pending lot file (ENV_ETAT 5) of the sender once, then marks every row of that
    ''' file as sent (ENV_ETAT 3). Returns -1 on success or 0 after logging out of SMTP and closing
    ''' the session.
    ''' </summary>
    Function INTERNETEnvoyerFichiers(ByRef nocps As String, ByRef bJeCause As Short) As Short
        Cursor.Current = Cursors.WaitCursor

        Dim retour As Integer, NumeroLot As Integer, NbFacturesDansLot As Integer
        Dim typeflux As String, DreOuDro2 As String
        Dim IdentCompteDre As String, codeapposeparm As String
        Dim sujetMessage As String, fichierlu As String = "", nomfichier As String = ""
        Dim Sujet As String
        Dim sujetPrefixe As String
        Dim ToD As String
        Dim sql As String

        ' In replacement mode, lots are looked up under the replaced practitioner's identifier.
        If (moderemplacement = 1) Then
            IdentCompteDre = identremplace & cleidentremplace
        Else
            IdentCompteDre = nocps
        End If

        Dim rs_lot As DAO.Recordset
        Dim qd_lot As DAO.QueryDef

        sql = "PARAMETERS pEmetteur Text ( 255 ); " & _
        "SELECT DISTINCT ENVOI_LOT.ENV_NO_EMETTEUR, ENVOI_LOT.ENV_TYPE_FLUX, " & _
        "ENVOI_LOT.ENV_DRE_ADRESSE,ENVOI_LOT.ENV_DRE_DOMAINE,ENVOI_LOT.ENV_TYPE_FACTURE, " & _
        "ENVOI_LOT.ENV_TYPE_EMETTEUR, ENVOI_LOT.ENV_ARL_EMETTEUR, ENVOI_LOT.ENV_NOM_PRAT, " & _
        "ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER " & _
        "From ENVOI_LOT Where (((ENVOI_LOT.ENV_NO_EMETTEUR) = pEmetteur) And ((ENVOI_LOT.ENV_ETAT) = 5)) order by ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER"

        qd_lot = base_envoi.CreateQueryDef("", sql)
        qd_lot.Parameters("pEmetteur").Value = IdentCompteDre
        rs_lot = qd_lot.OpenRecordset()

        ' A DAO RecordCount only counts the records visited so far, so the cursor moves to the
        ' last record to get the full count, then back to the first.
        If Not rs_lot.EOF Then
            rs_lot.MoveLast()
            Mmain.Log("Nombre théorique de fichiers à envoyer : " & rs_lot.RecordCount)
            rs_lot.MoveFirst()
        End If
        While Not rs_lot.EOF

            ' fichierlu and nomfichier start as "", so the first row always passes. Later rows
            ' pass only when the mailbox or file changes (case-insensitively, under Option Compare
            ' Text), so each file is sent once even when several distinct rows point to it.
            If rs_lot.Fields("ENV_BAL").Value <> fichierlu Or rs_lot.Fields("ENV_FICHIER").Value <> nomfichier Then
                fichierlu = rs_lot.Fields("ENV_BAL").Value
                nomfichier = rs_lot.Fields("ENV_FICHIER").Value
                Mmain.Log("envoi du fichier " & nomfichier & " de la bal " & fichierlu)
                ' A null or 1 invoice type means an FSE. Its destination comes from
                ' ENV_REGROUP_FIC, taking 2 characters from position 17 and 3 from position 21
                ' (1-based). Any other type is a DRE, addressed as
                ' ENV_DRE_ADRESSE@ENV_DRE_DOMAINE.
                If IsDBNull(rs_lot.Fields("ENV_TYPE_FACTURE").Value) OrElse rs_lot.Fields("ENV_TYPE_FACTURE").Value = 1 Then
                    DreOuDro2 = Mid(rs_lot.Fields("ENV_REGROUP_FIC").Value, 17, 2)
                    typeflux = Mid(rs_lot.Fields("ENV_REGROUP_FIC").Value, 21, 3)
                    'récupération des adresses des distributeurs : FSE et AMC
                    ToD = TransRecupAdressDest(DreOuDro2, typeflux)
                    sujetPrefixe = "FSE"
                    codeapposeparm = "B2"
                Else
                    ToD = rs_lot.Fields("ENV_DRE_ADRESSE").Value & "@" & rs_lot.Fields("ENV_DRE_DOMAINE").Value
                    sujetPrefixe = "DRE"
                    codeapposeparm = "DR"
                End If

                ' The content subject is stripped of TEST/DEMO only when RSStest is set,
                ' characters 3 to 5 of the destination are "349" and "fsereelle" is nonzero.
                If RSStest And Mid(ToD, 3, 3) = "349" And Not (GetPrivateProfileint("RSS", "fsereelle", 0, tcecini) = 0) Then
                    ' 08/02/2008 Mise en test de Cegetel
                    Sujet = sujetPrefixe & "/" & codeapposeparm
                Else
                    ' Character 24 of ENV_REGROUP_FIC chooses the mode, with ENV_TYPE_FLUX as
                    ' fallback. For example, prefix "FSE", code "B2" and a "T" give "FSETEST/B2",
                    ' while no marker gives "FSE/B2".
                    Select Case UCase(Mid(rs_lot.Fields("ENV_REGROUP_FIC").Value, 24, 1))
                        Case "T"
                            Sujet = sujetPrefixe & "TEST/" & codeapposeparm
                        Case "D"
                            Sujet = sujetPrefixe & "DEMO/" & codeapposeparm
                        Case Else
                            If NullDonneVide(rs_lot.Fields("ENV_TYPE_FLUX")) = "D" Then
                                Sujet = sujetPrefixe & "DEMO/" & codeapposeparm
                            ElseIf NullDonneVide(rs_lot.Fields("ENV_TYPE_FLUX")) = "T" Then
                                Sujet = sujetPrefixe & "TEST/" & codeapposeparm
                            Else
                                Sujet = sujetPrefixe & "/" & codeapposeparm
                            End If
                    End Select
                End If

                sql = "PARAMETERS pBal Text ( 255 ), pFichier Text ( 255 ); " & _
                "SELECT ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_PREFIXE_SUJET, ENVOI_LOT.NB_TRANS, " & _
                "ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER, ENVOI_LOT.ENV_NBRE_FSE, ENVOI_LOT.ENV_ETAT, " & _
                "ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_RSS_SUJET, ENVOI_LOT.ENV_RSS_DEST " & _
                "From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_BAL)=pBal) AND ((ENVOI_LOT.ENV_FICHIER)=pFichier))"

                Dim qd_lot2 As DAO.QueryDef = base_envoi.CreateQueryDef("", sql)
                qd_lot2.Parameters("pBal").Value = rs_lot.Fields("ENV_BAL").Value
                qd_lot2.Parameters("pFichier").Value = rs_lot.Fields("ENV_FICHIER").Value
                Dim rs_lot2 As DAO.Recordset : rs_lot2 = qd_lot2.OpenRecordset()
                NbFacturesDansLot = 0
                NumeroLot = 0
                Dim Prefixe As String = ""

                ' The lot number is the first row's ENV_CODE modulo 100000, i.e. its last five
                ' digits: 1234567 gives 34567. The invoice count is the sum of ENV_NBRE_FSE over
                ' every row sharing this mailbox and file.
                While Not rs_lot2.EOF
                    If NumeroLot = 0 Then
                        NumeroLot = rs_lot2.Fields("ENV_CODE").Value Mod 100000
                        Prefixe = NullDonneVide(rs_lot2.Fields("ENV_PREFIXE_SUJET"))
                    End If
                    NbFacturesDansLot = NbFacturesDansLot + rs_lot2.Fields("ENV_NBRE_FSE").Value
                    rs_lot2.MoveNext()
                End While
                ' Right(Left(sujet_message, 8), 6) takes characters 3 to 8. A mismatch with the
                ' stored prefix only shows a warning; sending goes on.
                If encoursagrement Then 'normalement jamais fais
                    If Right(Prefixe, 6) <> Right(Left(sujet_message, 8), 6) Then
                        MsgBox("Attention : changement du sujet des messages, vérifier FISISV32.dll" & _
                               vbCrLf & "Sujet fourni par les SSV : " & Right(Prefixe, 6) & vbCrLf & _
                               "Sujet défini dans FISISV32.DLL : " & Right(Left(sujet_message, 8), 6))
                    End If
                End If
                Dim Expediteur As String
                If (moderemplacement = 1) Then
                    Expediteur = "00000" & identremplace & cleidentremplace
                Else
                    Expediteur = rs_lot.Fields("ENV_ARL_EMETTEUR").Value
                End If
                ' The subject is prefix, sender, the current date as yyyymmdd and time as hhnnss,
                ' the lot number on five digits, then the invoice count on five digits. For
                ' example, lot 42 and 7 invoices end in "00042/00007". A stored prefix takes
                ' priority. Otherwise the prefix depends on the invoice type.
                If Len(Prefixe) = 0 Then
                    If IsDBNull(rs_lot.Fields("ENV_TYPE_FACTURE").Value) Then
                        sujetMessage = "SV131000/" & Expediteur & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(NumeroLot, "00000") & "/" & VB6.Format(NbFacturesDansLot, "00000")
                    Else
                        If rs_lot.Fields("ENV_TYPE_FACTURE").Value = 1 Then
                            sujetMessage = sujet_message & Expediteur & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(NumeroLot, "00000") & "/" & VB6.Format(NbFacturesDansLot, "00000")
                        Else
                            ' A non-FSE type replaces the start of sujet_message with "DR" and
                            ' keeps its last 7 characters.
                            sujetMessage = "DR" & Right(sujet_message, 7) & Expediteur & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(NumeroLot, "00000") & "/" & VB6.Format(NbFacturesDansLot, "00000")
                        End If
                    End If
                Else
                    sujetMessage = Prefixe & "/" & Expediteur & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(NumeroLot, "00000") & "/" & VB6.Format(NbFacturesDansLot, "00000")
                End If

                ' Debug override: a default destination is proposed according to the domain found
                ' in ENV_REGROUP_FIC, and the user can replace it. Leading spaces in these
                ' defaults are removed by Trim when sending. InputBox returns "" if cancelled.
                If GetPrivateProfileint("FORCAGE_DEBUG", "destinataire", 0, tcecini) Then
                    If InStr(rs_lot.Fields("ENV_REGROUP_FIC").Value, "DRE.RSS.FR") <> 0 Or encoursagrement = 1 Then
                        If InStr(rs_lot.Fields("ENV_REGROUP_FIC").Value, "OCDRE.RSS.FR") Then
                            ToD = "DRE.9999999999.001.9@cnda.rss.fr"
                        ElseIf InStr(rs_lot.Fields("ENV_REGROUP_FIC").Value, "NRDRE.RSS.FR") Then
                            ToD = " DRE.NR.001.9@cnda.rss.fr"
                        ElseIf InStr(rs_lot.Fields("ENV_REGROUP_FIC").Value, "RESMUT.TM.FR") Then
                            ToD = " DRE.NR.001.9@cnda.rss.fr"
                        ElseIf InStr(rs_lot.Fields("ENV_REGROUP_FIC").Value, "IPDRE.RSS.FR") Then
                            ToD = " DRE.IP.001.9@cnda.rss.fr"
                        ElseIf InStr(rs_lot.Fields("ENV_REGROUP_FIC").Value, "SADRE.RSS.FR") Then
                            ToD = " DRE.SA.001.9@cnda.rss.fr"
                        ElseIf InStr(rs_lot.Fields("ENV_REGROUP_FIC").Value, "SPDRE.RSS.FR") Then
                            ToD = " DRE.SP.001.9@cnda.rss.fr"
                        ElseIf InStr(rs_lot.Fields("ENV_REGROUP_FIC").Value, "MADRE.RSS.FR") Then
                            ToD = " DRE.MA.001.9@cnda.rss.fr"
                        End If
                    End If
                    ToD = InputBox("FORCAGE : entrez le destinataire" & vbCrLf & "[Défaut : " & ToD & "]", "FORCAGE", ToD)
                End If
                If GetPrivateProfileint("FORCAGE_DEBUG", "typeflux", 0, tcecini) Then
                    Sujet = InputBox("FORCAGE : entrez le type de flux" & vbCrLf & "[Défaut : " & Sujet & "]", "FORCAGE", Sujet)
                End If

                ' The CDO send always returns False, so this branch never takes its error path.
                If GetPrivateProfileint("options", "utiliserCDO", 0, tcecini) = 1 Then
                    retour = CDOinternetsend(RecupRSSid(nocps), Trim(ToD), sujetMessage, Sujet & suffixe_compression, rs_lot.Fields("ENV_BAL").Value & rs_lot.Fields("ENV_FICHIER").Value)
                    If retour Then
                        ResultatTransec = "Erreur rencontrée pendant l'envoi internet : " & retour
                        Mmain.Log("Erreur rencontrée pendant l'envoi internet : " & retour)
                        ResultatTransecInt = 0
                        retour = CDOinternetlogoutsmtp()
                        retour = FISISV_INTERNETclose()
                        Cursor.Current = Cursors.Default
                        TransEcrireResultat()
                        INTERNETEnvoyerFichiers = 0
                        rs_lot2.Close()
                        rs_lot.Close()
                        Exit Function
                    End If
                Else
                    retour = FISISV_INTERNETsend(RecupRSSid(nocps), Trim(ToD), sujetMessage, Sujet & suffixe_compression, rs_lot.Fields("ENV_BAL").Value & rs_lot.Fields("ENV_FICHIER").Value)

                    If retour Then
                        ' 12345678 leaves ResultatTransec and the log untouched, but the run still
                        ' logs out, closes and returns 0.
                        If retour <> 12345678 Then     ' 12345678 : fichier déjà envoyé
                            ResultatTransec = "Erreur rencontrée pendant l'envoi internet : " & retour
                            Mmain.Log("Erreur rencontrée pendant l'envoi internet : " & retour)
                        End If
                        ResultatTransecInt = 0
                        retour = FISISV_INTERNETlogoutSMTP()
                        retour = FISISV_INTERNETclose()
                        Cursor.Current = Cursors.Default
                        TransEcrireResultat()
                        INTERNETEnvoyerFichiers = 0
                        rs_lot2.Close()
                        rs_lot.Close()
                        Exit Function
                    End If
                End If

                ' From here to the end of the procedure, any runtime error jumps to Erreur,
                ' including errors in later files of the outer loop.
                On Error GoTo Erreur
                ' rs_lot2 was read to EOF by the summing loop, so it is rewound before the rows
                ' are updated.
                rs_lot2.MoveFirst()
                While Not rs_lot2.EOF
                    ' Each row of the file is stamped with state 3, the send time, the subject and
                    ' the destination. NB_TRANS is incremented with null read as 0, and
                    ' trans_nblots counts rows, not files.
                    rs_lot2.Edit()
                    rs_lot2.Fields("ENV_ETAT").Value = CShort(3)

                    trans_nblots = trans_nblots + 1

                    rs_lot2.Fields("ENV_DATE_ENVOI").Value = Today & " " & TimeOfDay
                    rs_lot2.Fields("ENV_RSS_SUJET").Value = sujetMessage
                    rs_lot2.Fields("ENV_RSS_DEST").Value = ToD
                    rs_lot2.Fields("NB_TRANS").Value = NullDonneZero(rs_lot2.Fields("NB_TRANS")) + 1
                    rs_lot2.Update()


                    Mmain.Log("Envoi " & IIf(icompression = 1, "compressé ", "") & "internet lot=" & rs_lot2.Fields("ENV_CODE").Value & " Numéro envoi=" & rs_lot2.Fields("NB_TRANS").Value & " Praticien=" & nocps & " from=" & GetBALSesamVitale(vbcartecps.identtableprat) & " Message=" & sujetMessage & " Destinataire=" & ToD & " Contenu=" & Sujet & suffixe_compression)

                    rs_lot2.MoveNext()
                End While
                rs_lot2.Close()
                rs_lot2 = Nothing
            End If
            rs_lot.MoveNext()
        End While
        rs_lot.Close()
        rs_lot = Nothing

        Cursor.Current = Cursors.Default
        ResultatTransec = "Transmission effectuée correctement"
        ResultatTransecInt = -1
        TransEcrireResultat()
        ' Exit Function keeps the success path from falling into the Erreur handler below.
        INTERNETEnvoyerFichiers = -1
        Exit Function
' The handler records the error text, closes the session, calls Rollback on the DAO engine and
' returns 0.
Erreur:
        ResultatTransec = "ERREUR programme : " & ErrorToString()
        ResultatTransecInt = 0
        TransEcrireResultat()

        Mmain.Log("ERREUR programme : " & ErrorToString())
        Cursor.Current = Cursors.Default
        retour = FISISV_INTERNETclose()
        DAODBEngine_definst.Rollback()
        INTERNETEnvoyerFichiers = 0

    End Function

    ''' <summary>
    ''' The three CDO functions only return False, which their callers treat as success.
    ''' </summary>
    Public Function CDOinternetloginsmtp(ByRef nocps As Object) As Boolean
        Return False
    End Function
    Public Function CDOinternetlogoutsmtp() As Boolean
        Return False
    End Function
    Public Function CDOinternetsend(ByRef repnocps As Object, ByRef dest As Object, ByRef Sujet As Object, ByRef Typeetsuffixe_compression As Object, ByRef fichier As Object) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Encodes three characters at a time. Their codes form a 24-bit number, which is written as 8
    ''' octal digits; each pair of octal digits is a 6-bit index into the alphabet. For example,
    ''' "Man" gives 77*65536+97*256+110 = 5071214, octal "23260556", indices 19, 22, 5, 46, which is
    ''' "TWFu".
    ''' </summary>
    Public Function Base64Encode(ByRef inData As Object) As Object
        Dim outStr As String = "", cnv As Object, N As Integer, buf As Object
        For N = 1 To Len(inData) Step 3
            ' Mid past the end of the string returns "", and MyASC maps that to 0, so a short
            ' final group is zero-filled. The first character of a group always exists, so it uses
            ' Asc directly.
            cnv = 65536 * Asc(Mid(CStr(inData), N, 1)) + 256 * MyASC(Mid(CStr(inData), N + 1, 1)) + MyASC(Mid(CStr(inData), N + 2, 1))
            cnv = Oct(cnv)
            cnv = New String("0"c, 8 - Len(cnv)) & cnv
            buf = Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", CInt("&o" & Mid(CStr(cnv), 1, 2)) + 1, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", CInt("&o" & Mid(CStr(cnv), 3, 2)) + 1, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", CInt("&o" & Mid(CStr(cnv), 5, 2)) + 1, 1) & Mid("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", CInt("&o" & Mid(CStr(cnv), 7, 2)) + 1, 1)
            outStr = CStr(outStr) & CStr(buf)
        Next
        ' The zero-filled output characters are replaced by padding. For example, "M" gives
        ' 77*65536 = 5046272, octal "23200000", which is "TQAA" and becomes "TQ==".
        Select Case Len(inData) Mod 3
            Case 1 : outStr = Left(outStr, Len(outStr) - 2) & "=="
            Case 2 : outStr = Left(outStr, Len(outStr) - 1) & "="
        End Select
        Base64Encode = outStr
    End Function


    ''' <summary>
    ''' Reverses Base64Encode. The input must be a multiple of 4 characters once line breaks, tabs
    ''' and spaces are removed; otherwise a message box is shown and "" is returned. An unknown
    ''' character raises error 2.
    ''' </summary>
    Public Function Base64Decode(ByVal base64String As Object) As Object
        Dim sOut As String, nInCharCount As Object, idx2 As Object, nGroupCharCount As Object, lngWorkingValue As Object, idx As Object, sChr As Object

        sOut = ""
        Base64Decode = Nothing

        base64String = Replace(CStr(base64String), vbCrLf, "")
        base64String = Replace(CStr(base64String), Chr(9), "")
        base64String = Replace(CStr(base64String), " ", "")

        nInCharCount = Len(base64String)

        If nInCharCount Mod 4 <> 0 Then
            MsgBox("Erreur 1, Base64Decode")
            Base64Decode = ""
            Exit Function
        End If

        ' Each group of four builds a 24-bit value in base 64, and each "=" lowers the number of
        ' characters kept for that group.
        For idx = 1 To nInCharCount Step 4
            nGroupCharCount = 3
            lngWorkingValue = 0

            For idx2 = 0 To 3
                Dim currChar As Object = Mid(base64String, idx + idx2, 1)
                If currChar = "=" Then
                    nGroupCharCount = nGroupCharCount - 1
                    sChr = 0
                Else
                    ' vbBinaryCompare overrides Option Compare Text here, so "a" and "A" map to
                    ' different indices. InStr returns 0 when the character is missing, giving -1.
                    sChr = InStr(1, "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/", currChar, vbBinaryCompare) - 1

                End If
                If sChr = -1 Then
                    Err.Raise(2, "Base64Decode", "Bad character In Base64 string.")
                    Exit Function
                End If

                lngWorkingValue = 64 * lngWorkingValue + sChr
            Next

            ' The value is written as 6 hex digits and split into three bytes. For example, "TQ=="
            ' gives 19*262144 + 16*4096 = 5046272, hex "4D0000", which yields "M" and two Chr(0).
            ' Only the first character is kept.
            lngWorkingValue = Hex(lngWorkingValue)
            lngWorkingValue = New String("0"c, 6 - Len(lngWorkingValue)) & lngWorkingValue
            Dim testval As Object = Chr(CByte("&H" & Mid(lngWorkingValue, 1, 2))) & Chr(CByte("&H" & Mid(lngWorkingValue, 3, 2))) & Chr(CByte("&H" & Mid(lngWorkingValue, 5, 2)))

            sOut = sOut & Left(CStr(testval), CInt(nGroupCharCount))
        Next

        Base64Decode = sOut
    End Function

    ''' <summary>
    ''' Returns 0 for an empty string instead of calling Asc, which lets Base64Encode read past the
    ''' end of its input.
    ''' </summary>
    Public Function MyASC(ByRef OneChar As Object) As Object
        If OneChar = "" Then
            MyASC = 0
        Else
            MyASC = Asc(OneChar)
        End If
    End Function

End Module
