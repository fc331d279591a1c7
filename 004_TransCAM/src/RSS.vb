' Sends and receives billing files over RSS through the FISISV_* session calls, using rss.ini for
' mailbox credentials and the ENVOI_LOT table for outgoing batches. RSSTransferts drives one run.
' For each practitioner that has credentials, it initialises the session once, logs in, and calls
' RSSrecevoir to pull return files into the inbox and error folders. It then processes those files
' and calls RSSEnvoyerFichiers, which sends each pending mailbox/file pair and marks its rows as
' sent inside a DAO transaction. Every exit path reports through ResultatTransec,
' ResultatTransecInt and TransEcrireResultat, using -1 for success and 0 for failure;
' majspecialrss separately copies one rss.ini section into another.
Option Compare Text
Option Strict Off
Option Explicit On
Imports DAO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module RSS
    Dim iARLTraites As Short
    ''' <summary>
    ''' Copies the RSS settings from section "0"&amp;noidentnat to section "0"&amp;noRPPS, only when
    ''' typident is "8" and the source has a Pop3Login value.
    ''' </summary>
    Sub majspecialrss(ByRef noidentnat As Object, ByRef noRPPS As Object, ByRef typident As Object)

        Dim LongueurRetour As Integer
        Dim Chaine2 As String
        ' The API writes into this buffer and returns the number of characters copied, so the
        ' string must be sized before each call.
        Chaine2 = Space(255)

        ' A return of 0 means the key is absent or empty, because the default is "", so there is
        ' nothing to copy.
        LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "Pop3Login", "", Chaine2, 255, "rss.ini")
        If LongueurRetour = 0 Then Exit Sub

        If Left(Chaine2, LongueurRetour) = "" Then Exit Sub


        If typident = "8" Then
            'on cherche la valeur avant majuscule
            LongueurRetour = declare32.GetPrivateProfileString("0" & noRPPS, "Pop3Login", "", Chaine2, 255, "rss.ini")
            ' An existing Pop3Login in the target section means it is already configured, and it
            ' is never overwritten.
            If Not LongueurRetour = 0 Then Exit Sub


            'sinon double parametrage

            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "Pop3Login", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "Pop3Login", Chaine2, "rss.ini")
            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "Pop3Password", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "Pop3Password", Chaine2, "rss.ini")

            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "smtpserver", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "smtpserver", Chaine2, "rss.ini")


            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "Pop3Server", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "Pop3Server", Chaine2, "rss.ini")


            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "MailAddr", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "MailAddr", Chaine2, "rss.ini")


            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "Localhost", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "Localhost", Chaine2, "rss.ini")


            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "Pop3EncPassword", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "Pop3EncPassword", Chaine2, "rss.ini")


            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "Pop3Password", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "Pop3Password", Chaine2, "rss.ini")


            LongueurRetour = declare32.GetPrivateProfileString("0" & noidentnat, "typeps", "", Chaine2, 255, "rss.ini")
            LongueurRetour = declare32.WritePrivateProfileString("0" & noRPPS, "typeps", Chaine2, "rss.ini")

        End If


    End Sub

    ''' <summary>
    ''' Returns -1 when every pending pair for the emitter was sent and recorded, or 0 on a send
    ''' error or runtime error; pairs committed before a failure stay in state 3.
    ''' </summary>
    Public Function RSSEnvoyerFichiers(ByRef nocps As String, ByRef noadeli As String, ByRef bJeCause As Short) As Short
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim Destinataire, typeflux, NomFichier As String
        Dim ForcageMessage, reglestyposage As String
        Dim bal, fichier As String
        Dim compteurlot, narl, reponse As Integer
        Dim fam_doss, request As String
        Dim rstbal As Recordset
        Dim typeps, TYPEFACT As String
        Dim bTransOuverte As Boolean = False

        bal = ""
        fichier = ""
        Dim nocpsrecherche As String
        ' In replacement mode, the lookup uses the replaced identity plus its key instead of the
        ' card number passed in.
        If vbcartecps.moderemplacement = 1 Then
            nocpsrecherche = vbcartecps.identremplace & vbcartecps.cleidentremplace
        Else
            nocpsrecherche = nocps
        End If
        ' Quotes are doubled to keep the value inside the SQL literal. Rows in state 5 are ordered
        ' by ENV_BAL, ENV_FICHIER so that all rows for one pair are adjacent.
        request = "SELECT DISTINCT ENVOI_LOT.ENV_NO_EMETTEUR, ENVOI_LOT.ENV_TYPE_FLUX, ENVOI_LOT.ENV_DRE_ADRESSE,ENVOI_LOT.ENV_DRE_DOMAINE," & _
            "ENVOI_LOT.ENV_TYPE_FACTURE, " & _
            "ENVOI_LOT.ENV_TYPE_EMETTEUR, ENVOI_LOT.ENV_ARL_EMETTEUR, ENVOI_LOT.ENV_NOM_PRAT, " & _
            "ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER " & _
            "From ENVOI_LOT " & _
            "Where (((ENVOI_LOT.ENV_NO_EMETTEUR) = '" & Replace(nocpsrecherche, "'", "''") & "') And ((ENVOI_LOT.ENV_ETAT) = 5)) " & _
            "order by ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER"

        Dim Rs As Recordset = base_envoi.OpenRecordset(request)

        typeps = ""
        Do While Not Rs.EOF
            ' DISTINCT can still return several rows for one pair when other columns differ;
            ' comparing with the previous pair ensures each pair is sent once.
            If Rs.Fields("ENV_BAL").Value <> bal Or Rs.Fields("ENV_FICHIER").Value <> fichier Then
                bal = Rs.Fields("ENV_BAL").Value
                fichier = Rs.Fields("ENV_FICHIER").Value


                ' Null or 1 selects FSE, where the recipient is resolved from characters 17-18 and
                ' 21-23 of ENV_REGROUP_FIC; any other type selects DRE, where the recipient is
                ' address@domain.
                If IsDBNull(Rs.Fields("ENV_TYPE_FACTURE").Value) OrElse Rs.Fields("ENV_TYPE_FACTURE").Value = 1 Then
                    Dim destregion, destadeli As String
                    destregion = Mid(Rs.Fields("ENV_REGROUP_FIC").Value, 17, 2)
                    destadeli = Mid(Rs.Fields("ENV_REGROUP_FIC").Value, 21, 3)
                    Destinataire = TransRecupAdressDest(destregion, destadeli)
                    fam_doss = "FSE"
                    TYPEFACT = "B2"
                Else
                    Destinataire = Rs.Fields("ENV_DRE_ADRESSE").Value & "@" & Rs.Fields("ENV_DRE_DOMAINE").Value
                    fam_doss = "DRE"
                    TYPEFACT = "DR"
                End If
                Dim AdresseTest As Integer = (RSStest And (Mid(Destinataire, 3, 3) = "349"))
                'conserver l'indentification de l'editeur
                reglestyposage = "RSS"
                ' And binds tighter than Or, so this branch needs both AdresseTest and the
                ' fsereelle flag in the RSS section of tcecini to be nonzero; the flow type then
                ' has no TEST/DEMO marker, for example FSE/B2.
                If 0 Or AdresseTest And _
                    GetPrivateProfileint(reglestyposage, "fsereelle", 0, tcecini) <> 0& Then  '' 23/02/15 Forcage de FSEReelle pour les tests Anonymes
                    typeflux = fam_doss & "/" & TYPEFACT
                Else
                    'positionner le typeflux sur la position 24 du champ REGRP_FICHIER
                    Select Case UCase(Mid(Rs.Fields("ENV_REGROUP_FIC").Value, 24, 1))
                        Case "T"
                            typeflux = fam_doss & "TEST/" & TYPEFACT
                        Case "D"
                            typeflux = fam_doss & "DEMO/" & TYPEFACT
                        Case Else
                            If NullDonneVide(Rs.Fields("ENV_TYPE_FLUX")) = "D" Then
                                typeflux = fam_doss & "DEMO/" & TYPEFACT
                            ElseIf NullDonneVide(Rs.Fields("ENV_TYPE_FLUX")) = "T" Then
                                typeflux = fam_doss & "TEST/" & TYPEFACT
                            Else
                                typeflux = fam_doss & "/" & TYPEFACT
                            End If
                    End Select
                End If
                ' This reloads every row that shares the current mailbox and file, to count its
                ' invoices and to update each row after sending.
                request = "SELECT ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_PREFIXE_SUJET, " & _
                    "ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER, ENVOI_LOT.ENV_NBRE_FSE, " & _
                    "ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_RSS_SUJET, " & _
                    "ENVOI_LOT.ENV_RSS_DEST " & _
                    "From ENVOI_LOT " & _
                    "WHERE (((ENVOI_LOT.ENV_BAL)='" & Replace(bal, "'", "''") & "') AND " & _
                    "((ENVOI_LOT.ENV_FICHIER)='" & Replace(fichier, "'", "''") & "'))"
                rstbal = base_envoi.OpenRecordset(request)
                'calcul du nbre de message par lot non encore envoyé
                narl = 0
                compteurlot = 0
                Dim prefixe_sujet As String = ""
                ' The first row returned supplies the batch counter (ENV_CODE) and the subject
                ' prefix; narl sums ENV_NBRE_FSE over all rows, so rows holding 3 and 4 give narl
                ' = 7.
                Do While Not rstbal.EOF
                    If compteurlot = 0 Then
                        compteurlot = rstbal.Fields("ENV_CODE").Value
                        prefixe_sujet = NullDonneVide(rstbal.Fields("ENV_PREFIXE_SUJET"))
                    End If
                    narl = narl + rstbal.Fields("ENV_NBRE_FSE").Value
                    rstbal.MoveNext()

                Loop
                'test de var global 
                If encoursagrement <> 0 Then
                    ' Right(Left(x, 8), 6) is characters 3 to 8 of sujet_message, which are
                    ' compared with the last 6 characters of the prefix; a mismatch only warns,
                    ' and the send goes ahead.
                    If Right(prefixe_sujet, 6) <> Right(Left(sujet_message, 8), 6) Then
                        MsgBox("Attention : changement du sujet des messages, vérifier FISISV32.dll" & Chr(13) & Chr(10) & _
                           "Sujet fourni par les SSV : " & Right(prefixe_sujet, 6) & Chr(13) & Chr(10) & _
                           "Sujet défini dans FISISV32.DLL : " & Right(Left(sujet_message, 8), 6))
                    End If
                End If

                If vbcartecps.moderemplacement = 1 Then
                    NomFichier = "00000" & vbcartecps.identremplace & vbcartecps.cleidentremplace
                Else
                    NomFichier = Rs.Fields("ENV_ARL_EMETTEUR").Value
                End If
                ' With no prefix, the subject head depends on the invoice type: Null uses the
                ' fixed "SV131000/" head, 1 uses sujet_message, and any other value uses "DR" plus
                ' the last 7 characters of sujet_message. Every form ends with date, time, a
                ' 5-digit counter and "/" plus a 5-digit count, so counter 42 with 7 invoices ends
                ' "00042/00007".
                If Len(prefixe_sujet) = 0 Then
                    If IsDBNull(Rs.Fields("ENV_TYPE_FACTURE").Value) Then
                        'AOBM03 contient toutes les infos
                        ForcageMessage = "SV131000/" & NomFichier & "/" & VB6.Format(Today, "yyyymmdd") & _
                            VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(compteurlot, "00000") _
                            & "/" & VB6.Format(narl, "00000")
                    Else
                        If Rs.Fields("ENV_TYPE_FACTURE").Value = 1 Then
                            ForcageMessage = sujet_message & NomFichier & "/" & VB6.Format(Today, "yyyymmdd") & _
                            VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(compteurlot, "00000") _
                            & "/" & VB6.Format(narl, "00000")
                        Else
                            ForcageMessage = "DR" & Right(sujet_message, 7) & NomFichier & "/" & VB6.Format(Today, "yyyymmdd") & _
                            VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(compteurlot, "00000") _
                            & "/" & VB6.Format(narl, "00000")
                        End If
                    End If
                Else
                    ForcageMessage = prefixe_sujet & "/" & NomFichier & "/" & VB6.Format(Today, "yyyymmdd") & _
                            VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(compteurlot, "00000") & "/" & VB6.Format(narl, "00000")
                End If
                reglestyposage = "FORCAGE_DEBUG"
                ' Debug flags in FORCAGE_DEBUG let the user override the recipient and the flow
                ' type; the computed value is offered as the default, and InputBox returns "" on
                ' cancel.
                If GetPrivateProfileint(reglestyposage, "destinataire", 0, tcecini) <> 0 Then
                    Destinataire = InputBox("FORCAGE : entrez le destinataire" & Chr(13) & Chr(10) & _
                        "[Défaut : " & Destinataire & "]", "FORCAGE", Destinataire)
                End If
                reglestyposage = "FORCAGE_DEBUG"
                If GetPrivateProfileint(reglestyposage, "typeflux", 0, tcecini) <> 0 Then
                    typeflux = InputBox("FORCAGE : entrez le type de flux" & Chr(13) & Chr(10) & _
                        "[Défaut : " & typeflux & "]", "FORCAGE", typeflux)
                End If
                Dim rssid As String
                ' The sender id is "0" followed by noadeli, which RSSTransferts passes as the
                ' practitioner's noidentnat.
                rssid = RecupRSSid(noadeli)
                Dim objetdonnees As String
                ' The content type sent is the flow type with suffixe_compression appended, for
                ' example FSE/B2 plus that suffix.
                objetdonnees = typeflux + suffixe_compression
                'envoi du message
                Dim fichasender As String = Rs.Fields("ENV_BAL").Value & Rs.Fields("ENV_FICHIER").Value
                reponse = FISISV_RSSsend(rssid, Trim(Destinataire) _
                    , ForcageMessage, objetdonnees, fichasender)
                ' Any nonzero send result ends the whole call. The session is logged out and
                ' closed, the recordsets are closed and 0 is returned, so rows of this pair and of
                ' later pairs keep state 5.
                If reponse <> 0 Then
                    ResultatTransec = "Erreur rencontrée pendant l'envoi RSS : " & reponse
                    Log("Erreur rencontrée pendant l'envoi RSS : " & reponse)
                    ResultatTransecInt = 0
                    reponse = FISISV_RSSlogout()
                    reponse = FISISV_RSSclose()
                    rstbal.Close()
                    Rs.Close()
                    System.Windows.Forms.Cursor.Current = vbnormal
                    TransEcrireResultat()
                    Return 0
                End If

                ' The transaction makes all row updates for this pair commit or roll back
                ' together; bTransOuverte tells the error handler whether a rollback is due.
                DAODBEngine_definst.BeginTrans()
                bTransOuverte = True
                ' Runtime errors from this point onward jump to erreur.
                On Error GoTo erreur
                ' The counting loop left rstbal at EOF, so it must be rewound before the rows are
                ' updated.
                rstbal.MoveFirst()

                Do While Not rstbal.EOF

                    rstbal.Edit()
                    ' State 3 marks the row as sent. trans_nblots is a module-wide counter that is
                    ' incremented per row and never reset here.
                    rstbal.Fields("ENV_ETAT").Value = 3
                    trans_nblots = trans_nblots + 1
                    rstbal.Fields("ENV_DATE_ENVOI").Value = Today & " " & TimeOfDay
                    rstbal.Fields("ENV_RSS_SUJET").Value = ForcageMessage
                    rstbal.Fields("ENV_RSS_DEST").Value = Destinataire
                    ' A Null NB_TRANS counts as 0, so the first transmission stores 1.
                    rstbal.Fields("NB_TRANS").Value = NullDonneZero(rstbal.Fields("NB_TRANS")) + 1
                    rstbal.Update()
                    Log("Envoi RSS " & IIf(icompression = 1, "compressé ", "") & _
                        "lot=" & rstbal.Fields("ENV_CODE").Value & " Numéro envoi=" & _
                    rstbal.Fields("NB_TRANS").Value & " Praticien=" & nocps & " Message=" & ForcageMessage & _
                    " Destinataire=" & Destinataire & " Contenu=" & typeflux & suffixe_compression)
                    rstbal.MoveNext()

                Loop
                ' Each pair commits on its own, so a later failure rolls back only the pair in
                ' progress.
                DAODBEngine_definst.CommitTrans()
                bTransOuverte = False
                rstbal.Close()
            End If
            Rs.MoveNext()

        Loop
        Rs.Close()

        System.Windows.Forms.Cursor.Current = vbnormal
        ResultatTransec = "Transmission effectuée correctement"
        ResultatTransecInt = -1
        TransEcrireResultat()
        Return -1
' Reached only through On Error. It reports the runtime error and rolls back the open transaction,
' if any, before returning 0.
erreur:


        ResultatTransec = "ERREUR programme : " & ErrorToString()
        ResultatTransecInt = 0
        TransEcrireResultat()
        Log("ERREUR programme : " & ErrorToString)
        System.Windows.Forms.Cursor.Current = vbnormal
        If bTransOuverte Then DAODBEngine_definst.Rollback()
        Rs.Close()
        Return (0)
    End Function
    ''' <summary>
    ''' Builds the RSS login id by prefixing "0", so "123" becomes "0123".
    ''' </summary>
    Function RecupRSSid(ByRef pCPS As String) As String
        RecupRSSid = "0" & pCPS
    End Function

    ''' <summary>
    ''' Returns -1 unless InsererCPS_v2 fails for some practitioner; any connection, receive or send
    ''' error aborts the run at once and returns 0.
    ''' </summary>
    Public Function RSSTransferts(ByRef bJeCause As Short) As Short

        ' bTransfertsEffectues starts as -1 and drops to 0 on an InsererCPS_v2 failure.
        ' bConnexionOk records whether any practitioner had usable credentials.
        Dim bConnexionOk, bTransfertsEffectues As Short
        Dim Lfonction, garanty As Integer

        Dim typeident As String
        Dim Chaine2 As New VB6.FixedLengthString(255)
        Dim icconnexion As Short
        Dim nocpsdest As String

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        bTransfertsEffectues = -1
        bConnexionOk = False

        Dim rstvar As Recordset
        ' situationcourante defaults to 1, which limits the run to practitioner identtableprat; 0
        ' processes every practitioner that has a billing number and key.
        If GetPrivateProfileint("ParamEnv", "situationcourante", 1, tcecini) Then
            rstvar = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null")
        Else
            rstvar = bdd.OpenRecordset("select * from praticien where noidentfac is not null and cleidentfac is not null")
        End If


        Do While Not rstvar.EOF
            ' DoEvents keeps the window responsive between practitioners.
            System.Windows.Forms.Application.DoEvents()
            ' The billing number plus its key identifies the mailbox for receiving, sending and
            ' logging, while noidentnat drives credentials and login.
            nocpsdest = rstvar.Fields("noidentfac").Value & rstvar.Fields("cleidentfac").Value

            ' A single practitioner with a Null noidentnat aborts the whole run, even after
            ' earlier practitioners were processed.
            If IsDBNull(rstvar.Fields("noidentnat").Value) Then
                MsgBox("Enregistrement PRATICIEN non valide (Champ noidentnat invalide)" & Chr(13) & Chr(10) & _
                    "Télétransmission IMPOSSIBLE" & Chr(13) & Chr(10) & "Contactez le support technique TransCAM", MsgBoxStyle.Critical, "TransCAM")
                ResultatTransec = "Enregistrement PRATICIEN non valide (Champ noidentnat invalide), télétransmission IMPOSSIBLE : contactez le support technique TransCAM"
                ResultatTransecInt = 0
                System.Windows.Forms.Cursor.Current = vbnormal
                TransEcrireResultat()
                rstvar.Close()
                Return 0
            End If
            typeident = rstvar.Fields("noidentnat").Value

            ' Only the returned lengths matter here. If both login and password are empty under
            ' "0"&noidentnat, the "8"&noidentnat section is tried instead.
            Lfonction = GetPrivateProfileString("0" & typeident, "Pop3Login", "", Chaine2.Value, 255, "rss.ini")
            garanty = GetPrivateProfileString("0" & typeident, "Pop3Password", "", Chaine2.Value, 255, "rss.ini")
            Dim sNoCpsEditeur As String = "0" & typeident
            If Lfonction = 0 And garanty = 0 Then
                Lfonction = GetPrivateProfileString("8" & typeident, "Pop3Login", "", Chaine2.Value, 255, "rss.ini")
                garanty = GetPrivateProfileString("8" & typeident, "Pop3Password", "", Chaine2.Value, 255, "rss.ini")
                If Not (Lfonction = 0) Or Not (garanty = 0) Then
                    sNoCpsEditeur = "8" & typeident
                End If
            End If
            ' Both values must be non-empty in the section read last. For example, a "0" section
            ' with a login but no password skips the fallback, fails this test and skips the
            ' practitioner without a message.
            If Lfonction <> 0 And garanty <> 0 Then

                bConnexionOk = True
                Lfonction = InsererCPS_v2(typeident, rstvar.Fields("nomps").Value & " " & rstvar.Fields("prenomps").Value)
                If Lfonction = -1 Then


                    ' icconnexion goes to -1 before the first FISISV_RSSinit, so init runs once
                    ' per call. A result of -1 is only logged, 0 is normal, and any other value
                    ' aborts.
                    If Not icconnexion Then
                        icconnexion = -1
                        Lfonction = FISISV_RSSinit()

                        Select Case Lfonction
                            Case -1
                                Log("Erreur de connexion, Impossible d'accéder au Réseau Santé Social mais on continue")
                            Case 0
                                'Reprise normale juste vérificaiton de l'initialisation
                            Case Else
                                ResultatTransec = "Erreur rencontrée dans RSS_init : " & Lfonction
                                Log("Erreur rencontrée dans RSS_init : " & Lfonction)
                                ResultatTransecInt = 0
                                System.Windows.Forms.Cursor.Current = vbnormal
                                TransEcrireResultat()
                                rstvar.Close()
                                Return 0
                        End Select

                    End If
                    ' Any nonzero login result closes the session and aborts the run with 0.
                    Lfonction = FISISV_RSSlogin(RecupRSSid(typeident))


                    If Lfonction Then
                        Lfonction = FISISV_RSSclose()
                        ResultatTransec = "Erreur de connexion, login=" & RecupRSSid(nocpsdest)
                        ResultatTransecInt = 0
                        System.Windows.Forms.Cursor.Current = vbnormal
                        TransEcrireResultat()
                        Log("Erreur de connexion, login=" & RecupRSSid(nocpsdest))
                        rstvar.Close()
                        Return 0
                    End If

                    Log("Réception des fichiers : no de cps = " & nocpsdest)

                    ' Return files are received and processed (ARL/RSP from the inbox, then
                    ' ANR/service files from the error folder) before the practitioner's pending
                    ' batches are sent.
                    If RSSrecevoir(nocpsdest, -1) Then
                        TransTraiterTousARLetRSP_BALin(True)
                        TransTraiterTousANRetService_BALerr(True)
                        Log("Envoi des fichiers : no de cps = " & nocpsdest)
                        If RSSEnvoyerFichiers(nocpsdest, typeident, -1) <> -1 Then
                            ResultatTransec = "Erreur d'envoi des fichiers : no de cps = " & nocpsdest
                            ResultatTransecInt = 0
                            System.Windows.Forms.Cursor.Current = vbnormal
                            TransEcrireResultat()
                            Log("Erreur d'envoi des fichiers : no de cps = " & nocpsdest)
                            RSSTransferts = 0
                            Lfonction = FISISV_RSSlogout()
                            If icconnexion Then Lfonction = FISISV_RSSclose()
                            rstvar.Close()
                            Exit Function
                        End If
                        ' Run after sending; its result is not checked.
                        Lfonction = TransTraiterLotsPraticienSansARL(nocpsdest)
                    Else
                        ResultatTransec = "Erreur de réception des fichiers : no de cps = " & nocpsdest
                        ResultatTransecInt = 0
                        System.Windows.Forms.Cursor.Current = vbnormal
                        TransEcrireResultat()
                        Log("Erreur de réception des fichiers : no de cps = " & nocpsdest)
                        RSSTransferts = 0
                        Lfonction = FISISV_RSSlogout()
                        If Not icconnexion Then Lfonction = FISISV_RSSclose()
                        rstvar.Close()
                        Exit Function
                    End If
                    transvoirfichiersamettreajour()

                    ' Logout after each practitioner lets the next one log in on the same
                    ' initialised session, which the final close shuts when icconnexion is set.
                    Lfonction = FISISV_RSSlogout()
                    If Not icconnexion Then Lfonction = FISISV_RSSclose()
                Else
                    bTransfertsEffectues = 0

                End If
            End If
            rstvar.MoveNext()

        Loop
        rstvar.Close()
        rstvar = Nothing

        If icconnexion Then Lfonction = FISISV_RSSclose()
        System.Windows.Forms.Cursor.Current = vbnormal

        ' The warning appears only when the caller asked for messages and no practitioner had both
        ' a login and a password.
        If bJeCause Then
            If Not bConnexionOk Then
                MsgBox("L'accès au Réseau Santé Social n'a pas été paramétré correctement. Les transferts n'ont pas été effectués.", MsgBoxStyle.Information, "TransCAM")
            End If
        End If
        If bTransfertsEffectues Then
            RSSTransferts = -1
        Else
            RSSTransferts = 0
        End If

    End Function

    ''' <summary>
    ''' Receives the practitioner's return files into its inbox and error folders; returns -1 on
    ''' success, or 0 after logging out and closing the session.
    ''' </summary>
    Function RSSrecevoir(ByRef nocps As String, ByRef bJeCause As Short) As Short

        Dim LongueurRetour, iRSSenregs As Integer
        Dim RepINBOX As String = ""
        Dim RepERR As String = ""
        Dim RepOUTBOXCPSId As String = ""
        Dim RacineBAL As String
        Dim Chaine As New VB6.FixedLengthString(255)
        Dim Chaine2 As New VB6.FixedLengthString(255)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'récupération du répertoire INBOX

        LongueurRetour = GetPrivateProfileString("inbox", "balinpath", "In\", Chaine.Value, 255, tcecini)
        ' Each folder read from tcecini gets a trailing backslash so the pieces can be
        ' concatenated.
        RepINBOX = Trim(Left(Chaine.Value, LongueurRetour))
        If Right(RepINBOX, 1) <> "\" Then RepINBOX = RepINBOX & "\"

        'récupération du répertoire BALERR

        LongueurRetour = GetPrivateProfileString("RSS", "balerrpath", "Err\", Chaine.Value, 255, tcecini)
        RepERR = Trim(Left(Chaine.Value, LongueurRetour))
        If Right(RepERR, 1) <> "\" Then RepERR = RepERR & "\"

        'récupération du répertoire OUTBOX
        'récupération du répertoire BAL
        LongueurRetour = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", Chaine2.Value, 255, tcecini)
        RepOUTBOXCPSId = Trim(Left(Chaine2.Value, LongueurRetour))
        If Right(RepOUTBOXCPSId, 1) <> "\" Then RepOUTBOXCPSId = RepOUTBOXCPSId & "\"

        '2ème partie : BAL concrètement
        RacineBAL = TransGetRacineBAL(nocps, 1)
        If Right(RacineBAL, 1) <> "\" Then RacineBAL = RacineBAL & "\"
        RepOUTBOXCPSId = RepOUTBOXCPSId & RacineBAL

        'RecupereResultats
        RepINBOX = RepOUTBOXCPSId & RepINBOX
        RepERR = RepOUTBOXCPSId & RepERR
        Dim nocpsrecherche As String
        If vbcartecps.moderemplacement = 1 Then
            nocpsrecherche = vbcartecps.identremplace & vbcartecps.cleidentremplace
            Log("Réception des fichier du PS : " & nocpsrecherche & " (Mode remplacement)")
        Else
            nocpsrecherche = nocps
        End If
        ' Messages are filtered on "SV/00000" plus the identity, which is the replaced one in
        ' replacement mode; results 0 and -1 are both accepted as success.
        iRSSenregs = FISISV_RSSreceive(RepINBOX, RepERR, "SV/" & "00000" & nocpsrecherche)
        If iRSSenregs <> 0 And iRSSenregs <> -1 Then
            LongueurRetour = FISISV_RSSlogout()
            LongueurRetour = FISISV_RSSclose()
            ResultatTransec = "Erreur de récupération des ARL et RSP"
            ResultatTransecInt = 0
            System.Windows.Forms.Cursor.Current = vbnormal
            TransEcrireResultat()
            Log("Erreur de récupération des ARL et RSP")
            Return 0
        End If

        System.Windows.Forms.Cursor.Current = vbnormal
        ResultatTransec = "Transmission effectuée correctement"
        ResultatTransecInt = -1
        TransEcrireResultat()


        Return -1

    End Function

End Module
