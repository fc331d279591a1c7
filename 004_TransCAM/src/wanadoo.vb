' Exchanges files with a remote messaging service through the FISISV_WANADOO* functions.
' WANADOOTransferts walks the practitioner table and opens one session for the whole run. For each
' eligible practitioner it logs in, calls WANADOOrecevoir and processes the inbound mail, calls
' WANADOOEnvoyerFichiers, then logs out; the session is closed once, after the loop. Sending
' groups ENVOI_LOT rows in state 5 by mailbox and file, builds a destination and subject per
' group, sends it, and marks the rows state 3 inside a DAO transaction. The three functions report
' through ResultatTransec, ResultatTransecInt and TransEcrireResultat and return vbTrue or vbFalse
' as a Short.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Module Wanadoo
	
	
	''' <summary>
	''' Sends every pending lot group of one emitter. Returns vbTrue on success and vbFalse after a
	''' runtime error that was rolled back. After a failed send it returns 0, the same value as
	''' vbFalse, and it has already logged out and closed the session itself.
	''' </summary>
	Public Function WANADOOEnvoyerFichiers(ByRef nocps As String, ByRef bJeCause As Short) As Short
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim sTypeFlux As String
        Dim inumenvoi As Integer
        Dim prefixesujet As String
        Dim nbfse As Integer
        Dim ceNoCPS As String
        Dim csRet As String
        Dim sNumerosLot As String

        Dim sql As String
        Dim LOT As DAO.Recordset
        Dim LOTFSE As DAO.Recordset
        Dim qdfLot As DAO.QueryDef
        Dim qdfLotFse As DAO.QueryDef
        Dim cledeflux As String
        Dim strDestinataire As String

        Dim lotdesc, lotpro As String
        Dim ret As Integer
        Dim rss_dest As String
        Dim sujet_msg As String
        Dim msg As String

        Dim idfacreel As String

        ' In replacement mode the emitter searched for is the replacing practitioner's identifier
        ' plus key, not nocps.
        If (vbcartecps.moderemplacement = 1) Then
            idfacreel = vbcartecps.identremplace & vbcartecps.cleidentremplace
        Else
            idfacreel = nocps
        End If
        ' Only rows in state 5 for this emitter are read. Ordering by ENV_BAL then ENV_FICHIER
        ' puts all rows of one mailbox/file pair next to each other, which the change test below
        ' relies on to handle each pair once.
        sql = "PARAMETERS pEmetteur Text; SELECT DISTINCT ENVOI_LOT.ENV_NO_EMETTEUR, ENVOI_LOT.ENV_TYPE_FLUX, ENVOI_LOT.ENV_DRE_ADRESSE,ENVOI_LOT.ENV_DRE_DOMAINE,ENVOI_LOT.ENV_TYPE_FACTURE, ENVOI_LOT.ENV_TYPE_EMETTEUR, ENVOI_LOT.ENV_ARL_EMETTEUR, ENVOI_LOT.ENV_NOM_PRAT, ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER From ENVOI_LOT Where (((ENVOI_LOT.ENV_NO_EMETTEUR) = [pEmetteur]) And ((ENVOI_LOT.ENV_ETAT) = 5)) order by ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER "
        qdfLot = base_envoi.CreateQueryDef("", sql)
        qdfLot.Parameters("pEmetteur").Value = idfacreel
        LOT = qdfLot.OpenRecordset()

        lotdesc = ""
        lotpro = ""

        Do While Not LOT.EOF
            ' A group is handled on its first row; later rows with the same ENV_BAL and
            ' ENV_FICHIER are skipped, since DISTINCT also spans the other columns and can return
            ' several rows per pair. Option Compare Text makes this comparison ignore case.
            If (LOT.Fields("ENV_BAL").Value <> lotdesc) Or (LOT.Fields("ENV_FICHIER").Value <> lotpro) Then

                lotdesc = LOT.Fields("ENV_BAL").Value
                lotpro = LOT.Fields("ENV_FICHIER").Value

                ' A null or 1 in ENV_TYPE_FACTURE means an FSE flow. Its address comes from
                ' TransRecupAdressDest, fed with 2 characters from position 17 and 3 from position
                ' 21 of ENV_REGROUP_FIC. Any other value is a DRE flow sent to
                ' ENV_DRE_ADRESSE@ENV_DRE_DOMAINE.
                If IsDBNull(LOT.Fields("ENV_TYPE_FACTURE").Value) OrElse LOT.Fields("ENV_TYPE_FACTURE").Value = 1 Then
                    strDestinataire = TransRecupAdressDest(Mid(LOT.Fields("ENV_REGROUP_FIC").Value, 17, 2), Mid(LOT.Fields("ENV_REGROUP_FIC").Value, 21, 3))
                    sTypeFlux = "FSE"
                    cledeflux = "B2"
                Else
                    strDestinataire = LOT.Fields("ENV_DRE_ADRESSE").Value & "@" & LOT.Fields("ENV_DRE_DOMAINE").Value
                    sTypeFlux = "DRE"
                    cledeflux = "DR"
                End If
                ' Three conditions together skip the test/demo markers: RSStest set, characters 3
                ' to 5 of the destination equal to "349", and a nonzero fsereelle key in section
                ' RSS of tcecini. The flow then keeps the plain form, such as "FSE/B2".
                If RSStest And (Mid(strDestinataire, 3, 3) = "349") And Not (GetPrivateProfileint("RSS", "fsereelle", vbFalse, tcecini) = vbFalse) Then
                    sTypeFlux &= "/" & cledeflux
                Else
                    'si bidouillage sur ENVOI_LOT.ENV_REGROUP_FIC = RSS1349T037BD00002
                    'ajouté aux cas déjà géré par FISI
                    'parce que pas de doc trouvé pour tester avec
                    Const indextestdemo = 24
                    ' Character 24 of ENV_REGROUP_FIC takes precedence over ENV_TYPE_FLUX. For
                    ' example, an FSE group with "T" there gives "FSETEST/B2", and a DRE group
                    ' with no marker and ENV_TYPE_FLUX "D" gives "DREDEMO/DR".
                    Select Case VB.UCase(Mid(LOT.Fields("ENV_REGROUP_FIC").Value, indextestdemo, 1))
                        Case "T"
                            sTypeFlux = sTypeFlux & "TEST/" & cledeflux
                        Case "D"
                            sTypeFlux = sTypeFlux & "DEMO/" & cledeflux
                        Case Else
                            If (NullDonneVide(LOT.Fields("ENV_TYPE_FLUX")) = "D") Then
                                sTypeFlux = sTypeFlux & "DEMO/" & cledeflux
                            ElseIf (NullDonneVide(LOT.Fields("ENV_TYPE_FLUX")) = "T") Then
                                sTypeFlux = sTypeFlux & "TEST/" & cledeflux
                            Else
                                sTypeFlux = sTypeFlux & "/" & cledeflux
                            End If
                    End Select
                End If


                ' Fetches every ENVOI_LOT row of the group whatever its state or emitter, so the
                ' FSE total and the later updates cover all of them.
                sql = "PARAMETERS pBal Text, pFichier Text; SELECT ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_PREFIXE_SUJET, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER, ENVOI_LOT.ENV_NBRE_FSE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_RSS_SUJET, ENVOI_LOT.ENV_RSS_DEST From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_BAL)=[pBal]) AND ((ENVOI_LOT.ENV_FICHIER)=[pFichier]))"

                qdfLotFse = base_envoi.CreateQueryDef("", sql)
                qdfLotFse.Parameters("pBal").Value = LOT.Fields("ENV_BAL").Value
                qdfLotFse.Parameters("pFichier").Value = LOT.Fields("ENV_FICHIER").Value
                LOTFSE = qdfLotFse.OpenRecordset()

                nbfse = 0
                inumenvoi = 0
                prefixesujet = ""
                ' Sums ENV_NBRE_FSE over the group, so rows with 3 and 4 FSE give nbfse 7. The
                ' envoi number and subject prefix both come from the first row whose ENV_CODE is
                ' nonzero.
                Do While Not LOTFSE.EOF
                    If (inumenvoi = 0) Then
                        inumenvoi = LOTFSE.Fields("ENV_CODE").Value
                        prefixesujet = NullDonneVide(LOTFSE.Fields("ENV_PREFIXE_SUJET"))
                    End If

                    nbfse = nbfse + LOTFSE.Fields("ENV_NBRE_FSE").Value
                    LOTFSE.MoveNext()
                Loop

                '23/02/07
                'Attention, il ne faut pas mélanger
                'emetteur des factures : pas forcément le praticien (ici nocps)
                '(ce n'est pas son No de CPS)

                'ne pas vérifier s'il y a un prefixe
                If (encoursagrement <> 0) Then
                    'condition nécessaire pour que en cours d'agrémentation
                    If (VB.Right(prefixesujet, 6) <> VB.Right(VB.Left(sujet_message, 8), 6)) Then
                        MsgBox("Attention : changement du sujet des messages, vérifier FISISV32.dll" & Chr(13) & Chr(10) & "Sujet fourni par les SSV : " & VB.Right(prefixesujet, 6) & Chr(13) & Chr(10) & "Sujet défini dans FISISV32.DLL : " & VB.Right(VB.Left(sujet_message, 8), 6), MsgBoxStyle.OkOnly)
                    End If
                End If
                ' The sender part of the subject is "00000" plus the replacing identifier and key
                ' in replacement mode; otherwise it is the row's ENV_ARL_EMETTEUR.
                If (vbcartecps.moderemplacement = 1) Then
                    ceNoCPS = "00000" & vbcartecps.identremplace & vbcartecps.cleidentremplace
                Else
                    ceNoCPS = LOT.Fields("ENV_ARL_EMETTEUR").Value
                End If
                'on supprime le prefixe donc plus besoin de mettre sujet_message
                If Len(prefixesujet) = 0 Then
                    If IsDBNull(LOT.Fields("ENV_TYPE_FACTURE").Value) Then
                        sujet_msg = "SV131000/" & ceNoCPS & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(inumenvoi, "00000") & "/" & VB6.Format(nbfse, "00000")
                    ElseIf (LOT.Fields("ENV_TYPE_FACTURE").Value = 1) Then
                        sujet_msg = sujet_message & ceNoCPS & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(inumenvoi, "00000") & "/" & VB6.Format(nbfse, "00000")
                    Else
                        sujet_msg = "DR" & VB.Right(sujet_message, 7) & ceNoCPS & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(inumenvoi, "00000") & "/" & VB6.Format(nbfse, "00000")
                    End If
                Else
                    sujet_msg = prefixesujet & "/" & ceNoCPS & "/" & VB6.Format(Today, "yyyymmdd") & VB6.Format(TimeOfDay, "hhnnss") & VB6.Format(inumenvoi, "00000") & "/" & VB6.Format(nbfse, "00000")
                End If

                ' Debug keys in section FORCAGE_DEBUG of tcecini let the operator overwrite the
                ' destination and the flow type before sending. The input box offers the computed
                ' value as its default.
                If (GetPrivateProfileint("FORCAGE_DEBUG", "destinataire", vbFalse, tcecini) <> vbFalse) Then
                    strDestinataire = InputBox("FORCAGE : entrez le destinataire" & Chr(13) & Chr(10) & "[Défaut : " & strDestinataire & "]", "FORCAGE", strDestinataire)
                End If
                If (GetPrivateProfileint("FORCAGE_DEBUG", "typeflux", vbFalse, tcecini) <> vbFalse) Then
                    sTypeFlux = InputBox("FORCAGE : entrez le type de flux" & Chr(13) & Chr(10) & "[Défaut : " & sTypeFlux & "]", "FORCAGE", sTypeFlux)
                End If

                ' The sending account comes from RecupRSSid of nocps, which is the billing
                ' identifier when the call comes from WANADOOTransferts.
                rss_dest = RecupRSSid(nocps)

                ' The content type passed to the send is the flow plus suffixe_compression, and
                ' the lot reference is ENV_BAL followed by ENV_FICHIER.
                csRet = sTypeFlux & suffixe_compression
                sNumerosLot = LOT.Fields("ENV_BAL").Value & LOT.Fields("ENV_FICHIER").Value
                ret = FISISV_WANADOOsend(rss_dest, VB.Trim(strDestinataire), sujet_msg, csRet, sNumerosLot)
                ' A nonzero send code stops processing for this emitter and no row of the current
                ' group is changed. The session is logged out and closed here, and both recordsets
                ' are closed.
                If (ret <> 0) Then
                    ResultatTransec = "Erreur rencontrée pendant l'envoi Wanadoo Santé : " & CStr(ret)
                    msg = "Erreur rencontrée pendant l'envoi Wanadoo Santé : " & ret
                    Log(msg)
                    ResultatTransecInt = vbFalse

                    ret = FISISV_WANADOOlogout()
                    ret = FISISV_WANADOOclose()
                    System.Windows.Forms.Cursor.Current = vbnormal

                    TransEcrireResultat()
                    LOTFSE.Close()
                    LOT.Close()
                    WANADOOEnvoyerFichiers = 0
                    Exit Function
                End If
                ' The row updates of one group run in a single DAO transaction. From the next step
                ' on, runtime errors jump to BASE__bugNumeroLot, and that handler stays in force
                ' for every later group of the loop.
                DAODBEngine_definst.BeginTrans()
                '4/04/2007 attention, accès disque à PARTIR d'ici
                'en cas d'erreur, on effectue un rollback sur la base

                On Error GoTo BASE__bugNumeroLot
                LOTFSE.MoveFirst()
                Do While Not LOTFSE.EOF
                    LOTFSE.Edit()

                    ' State 3 marks the row as sent, and the send date, subject and destination
                    ' are stored. NB_TRANS becomes NullDonneZero of its current value plus one,
                    ' and trans_nblots counts each updated row.
                    LOTFSE.Fields("ENV_ETAT").Value = 3
                    trans_nblots = trans_nblots + 1
                    LOTFSE.Fields("ENV_DATE_ENVOI").Value = Today & " " & TimeOfDay
                    LOTFSE.Fields("ENV_RSS_SUJET").Value = sujet_msg
                    LOTFSE.Fields("ENV_RSS_DEST").Value = strDestinataire
                    LOTFSE.Fields("NB_TRANS").Value = NullDonneZero(LOTFSE.Fields("NB_TRANS")) + 1
                    '5/09/2005

                    LOTFSE.Update()
                    ' The log line reads NB_TRANS after Update, so it shows the incremented count.
                    msg = "Envoi " & VB.IIf(icompression = 1, "compressé ", "") & "Wanadoo Santé lot=" & LOTFSE.Fields("ENV_CODE").Value & " Numéro envoi=" & LOTFSE.Fields("NB_TRANS").Value & " Praticien=" & nocps & " Message=" & sujet_msg & " Destinataire=" & strDestinataire & " Contenu=" & sTypeFlux & suffixe_compression
                    Log(msg)

                    LOTFSE.MoveNext()
                Loop

                ' Commits only once every row of the group has been updated. The recordset is then
                ' set to Nothing, which lets the error handler tell whether one is still open.
                DAODBEngine_definst.CommitTrans()
                LOTFSE.Close()
                LOTFSE = Nothing
            End If
            LOT.MoveNext()


        Loop

        ' Reached after all groups were sent and committed, and also when no row was in state 5;
        ' both cases report success.
        System.Windows.Forms.Cursor.Current = vbnormal

        ResultatTransec = "Transmission effectuée correctement"
        ResultatTransecInt = vbTrue
        TransEcrireResultat()

        LOT.Close()
        WANADOOEnvoyerFichiers = vbTrue
        Exit Function
' Handles any runtime error raised after the first BeginTrans. It reports and logs the message,
' rolls back, closes the recordsets still open and returns vbFalse.
BASE__bugNumeroLot:

        ResultatTransec = "ERREUR programme : " & ErrorToString()
        ResultatTransecInt = vbFalse
        TransEcrireResultat()

        msg = "ERREUR programme : " & ErrorToString()
        Log(msg)
        System.Windows.Forms.Cursor.Current = vbnormal
        DAODBEngine_definst.Rollback()
        If Not LOTFSE Is Nothing Then LOTFSE.Close()
        LOT.Close()
        WANADOOEnvoyerFichiers = vbFalse
        Exit Function
    End Function
	
	''' <summary>
	''' Retrieves inbound mail for one practitioner into its inbox and error directories. It returns
	''' vbTrue on success; after a failed receive it logs out, closes the session and returns
	''' vbFalse.
	''' </summary>
	Public Function WANADOOrecevoir(ByRef nocps As String, ByRef bJeCause As Short) As Short
        Dim repertoirebal As String
        Dim repertoireerr As String
        Dim longra As Integer
        Dim racine As String
        Dim reponse As Integer
        Dim repertoirein, repertoireout, idfacreel As String
        Dim longerr As New VB6.FixedLengthString(255)
        Dim buffer As New VB6.FixedLengthString(255)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' GetPrivateProfileString returns the number of characters copied, so taking Left by that
        ' length strips the padding of the fixed 255-character buffer. A trailing backslash is
        ' then added where missing.
        longra = GetPrivateProfileString("inbox", "balinpath", "In\", longerr.Value, 255, tcecini)
        repertoirein = Trim(VB.Left(longerr.Value, longra))
        If Not (VB.Right(repertoirein, 1) = "\") Then repertoirein = repertoirein & "\"

        longra = GetPrivateProfileString("RSS", "balerrpath", "Err\", longerr.Value, 255, tcecini)
        repertoireerr = Trim(VB.Left(longerr.Value, longra))
        If Not (VB.Right(repertoireerr, 1) = "\") Then repertoireerr = repertoireerr & "\"

        longra = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", buffer.Value, 255, tcecini)
        repertoirebal = Trim(VB.Left(buffer.Value, longra))
        If Not (VB.Right(repertoirebal, 1) = "\") Then repertoirebal = repertoirebal & "\"

        '4/07/07 prise en compte des SSV multi-racines
        'si TransgetRacineBal renvoie "", c'est pas trop grave:
        'racinebal = "" et on continue l'exécution de cette fonction
        racine = TransGetRacineBAL(nocps, 1)
        If Not (VB.Right(racine, 1) = "\") Then racine = racine & "\"
        ' repertoireout takes the base path before repertoirebal is overwritten. For example, base
        ' X\, root R1, In\ and Err\ give X\R1\In\ for received files and X\R1\Err\ for errors.
        repertoireout = repertoirebal
        repertoirebal = repertoirebal & racine & repertoirein
        repertoireout = repertoireout & racine & repertoireerr

        ' In replacement mode the replacing practitioner's mail is fetched instead of nocps's. The
        ' mailbox passed to the receive is "SV/00000" followed by that identifier.
        If (vbcartecps.moderemplacement = 1) Then
            idfacreel = vbcartecps.identremplace & vbcartecps.cleidentremplace
            Log("Réception des fichier du PS : " & idfacreel & " (Mode remplacement)")
        Else
            idfacreel = nocps
        End If

        'si modereemplacement = 0 alors nocps = idfacreel
        reponse = FISISV_WANADOOreceive(repertoirebal, repertoireout, "SV/00000" & idfacreel)

        ' A nonzero receive code ends the session here, so the caller cannot rely on it staying
        ' open.
        If (reponse <> 0) Then
            reponse = FISISV_WANADOOlogout()
            reponse = FISISV_WANADOOclose()
            ResultatTransec = "Erreur de récupération des ARL et RSP"
            ResultatTransecInt = vbFalse
            System.Windows.Forms.Cursor.Current = vbnormal
            TransEcrireResultat()
            Log("Erreur de récupération des ARL et RSP")
            WANADOOrecevoir = vbFalse
            Exit Function
        End If
        System.Windows.Forms.Cursor.Current = vbnormal

        ResultatTransec = "Transmission effectuée correctement"
        ResultatTransecInt = vbTrue

        TransEcrireResultat()

        WANADOOrecevoir = vbTrue
    End Function

    ''' <summary>
    ''' Runs the full receive/send cycle for the selected practitioners. It returns vbTrue unless a
    ''' practitioner's card check failed or the run was aborted. A failed card check is recorded and
    ''' the loop moves on to the next practitioner.
    ''' </summary>
    Public Function WANADOOTransferts(ByRef bJeCause As Short) As Short
        Dim connecte As Short
        Dim bal2connect As Short
        Dim ret2 As Integer
        Dim royal_mydossier As DAO.Recordset
        Dim passtossy, ret As Integer
        Dim ber As Boolean
        Dim nocps As String
        Dim signe As New VB6.FixedLengthString(255)
        Dim plusieurstentativesdansetdes As Short

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Stays true (-1) unless some practitioner's card check fails, and it alone decides the
        ' final result.
        plusieurstentativesdansetdes = -1

        bal2connect = 0
        Dim bAllSSV As Boolean
        Dim idfacreel As String
        ' With situationcourante nonzero (default 1) only the practitioner of the current card,
        ' identtableprat, is processed. Otherwise every practitioner with both billing fields set
        ' is processed.
        If (GetPrivateProfileint("ParamEnv", "situationcourante", 1, tcecini) <> 0) Then
            royal_mydossier = bdd.OpenRecordset("select * from praticien where idps = " & vbcartecps.identtableprat & " and noidentfac is not null and cleidentfac is not null")
        Else
            royal_mydossier = bdd.OpenRecordset("select * from praticien where noidentfac is not null and cleidentfac is not null")
        End If

        While Not royal_mydossier.EOF
            ' The billing identifier is noidentfac followed by cleidentfac. It names the
            ' fisisv32.ini section and the login account.
            idfacreel = royal_mydossier.Fields("noidentfac").Value & royal_mydossier.Fields("cleidentfac").Value

            ' A practitioner without noidentnat stops the whole run, even when earlier
            ' practitioners were already processed.
            If IsDBNull(royal_mydossier.Fields("noidentnat").Value) Then
                MsgBox("Enregistrement PRATICIEN non valide (Champ noidentnat invalide)" & Chr(13) & Chr(10) & "Télétransmission IMPOSSIBLE" & Chr(13) & Chr(10) & "Contactez le support technique TransCAM", MsgBoxStyle.Critical, "TransCAM")
                ResultatTransec = "Enregistrement PRATICIEN non valide (Champ noidentnat invalide), télétransmission IMPOSSIBLE : contactez le support technique TransCAM"
                If (connecte) Then passtossy = FISISV_WANADOOclose()
                royal_mydossier.Close()
                ResultatTransecInt = vbFalse
                System.Windows.Forms.Cursor.Current = vbnormal
                TransEcrireResultat()
                WANADOOTransferts = vbFalse
                Exit Function
            Else
                nocps = royal_mydossier.Fields("noidentnat").Value
                ' Only practitioners with a nonempty Pop3Login in the fisisv32.ini section "WS_0"
                ' plus the billing identifier are processed. The others are skipped silently, and
                ' if none has a login, bal2connect stays 0.
                ret = GetPrivateProfileString("WS_0" & idfacreel, "Pop3Login", "", signe.Value, 255, "fisisv32.ini")
                ret2 = GetPrivateProfileString("WS_0" & idfacreel, "Pop3Password", "", signe.Value, 255, "fisisv32.ini")
                If ret Then
                    bal2connect = -1
                    ' A nonzero pasdelecturecps skips the card check; otherwise InsererCPS_v2 must
                    ' accept the national number and the name.
                    If (GetPrivateProfileint("ParamEnv", "pasdelecturecps", 0, tcecini) <> 0) Then
                        ber = True
                    Else
                        ber = InsererCPS_v2(nocps, royal_mydossier.Fields("nomps").Value & " " & royal_mydossier.Fields("prenomps").Value)
                    End If
                    If ber Then
                        ' The session is initialised once per run. connecte then stays -1, so the
                        ' later "If Not connecte" branches never close it, and the only close
                        ' happens after the loop.
                        If Not (connecte) Then
                            connecte = -1
                            passtossy = FISISV_WANADOOinit()
                            Select Case passtossy
                                ' An init result of -1001 is handled as a user cancellation, with
                                ' a message box only when bJeCause is set. A result of 0
                                ' continues, and any other code aborts.
                                Case -1001
                                    If bJeCause Then
                                        System.Windows.Forms.Cursor.Current = vbnormal
                                        MsgBox("Transmission annulée par l'utilisateur.", MsgBoxStyle.Exclamation, "TransCAM")
                                    End If
                                    ResultatTransec = "Transmission annulée par l'utilisateur."
                                    royal_mydossier.Close()
                                    ResultatTransecInt = vbFalse
                                    System.Windows.Forms.Cursor.Current = vbnormal
                                    TransEcrireResultat()
                                    WANADOOTransferts = vbFalse
                                    Exit Function
                                Case 0
                                Case Else
                                    ResultatTransec = "Erreur rencontrée dans WANADOOinit : " & passtossy
                                    Log("Erreur rencontrée dans WANADOOinit : " & passtossy)
                                    royal_mydossier.Close()
                                    ResultatTransecInt = vbFalse
                                    System.Windows.Forms.Cursor.Current = vbnormal
                                    TransEcrireResultat()
                                    WANADOOTransferts = vbFalse
                                    Exit Function
                            End Select
                        End If
                        ' Each practitioner logs in with the RSS id of its billing identifier. A
                        ' nonzero result closes the session and aborts the run.
                        passtossy = FISISV_WANADOOlogin(RecupRSSid(idfacreel))
                        If (passtossy) Then
                            passtossy = FISISV_WANADOOclose()
                            ResultatTransec = "Erreur de connexion, login=" & RecupRSSid(idfacreel)
                            ResultatTransecInt = vbFalse
                            System.Windows.Forms.Cursor.Current = vbnormal
                            TransEcrireResultat()
                            Log("Erreur de connexion, login=" & RecupRSSid(idfacreel))
                            royal_mydossier.Close()
                            WANADOOTransferts = vbFalse
                            Exit Function
                        End If

                        Log("Réception des fichiers : no de cps = " & idfacreel)
                        ' vbTrue from WANADOOrecevoir equals CShort(True), which is -1. Inbox
                        ' acknowledgements and the error-box files are both processed before
                        ' sending.
                        If WANADOOrecevoir(idfacreel, -1) = CShort(True) Then
                            'traiter tous les ARL et RSP avant de reconsituer les fichiers
                            bAllSSV = True
                            TransTraiterTousARLetRSP_BALin(bAllSSV)
                            TransTraiterTousANRetService_BALerr(True)

                            Log("Envoi des fichiers : no de cps = " & idfacreel)
                            ' A failed send aborts the run after the remaining practitioners'
                            ' records are closed.
                            If Not (WANADOOEnvoyerFichiers(idfacreel, -1) = CShort(True)) Then
                                ResultatTransec = "Erreur d'envoi des fichiers : no de cps = " & idfacreel
                                ResultatTransecInt = vbFalse
                                System.Windows.Forms.Cursor.Current = vbnormal
                                TransEcrireResultat()
                                Log("Erreur d'envoi des fichiers : no de cps = " & idfacreel)
                                royal_mydossier.Close()

                                WANADOOTransferts = vbFalse
                                passtossy = FISISV_WANADOOlogout()
                                If Not connecte Then
                                    passtossy = FISISV_WANADOOclose()
                                End If
                                Exit Function
                            End If
                            Log("Traitement des lots sans ARL " & idfacreel)
                            ' Lots still without an ARL are handled only after a successful send,
                            ' and the returned code is not checked.
                            passtossy = TransTraiterLotsPraticienSansARL(idfacreel)

                        Else
                            System.Windows.Forms.Cursor.Current = vbnormal

                            ResultatTransec = "Erreur de réception des fichiers : no de cps = " & idfacreel
                            ResultatTransecInt = vbFalse
                            System.Windows.Forms.Cursor.Current = vbnormal
                            TransEcrireResultat()
                            Log("Erreur de réception des fichiers : no de cps = " & idfacreel)
                            royal_mydossier.Close()

                            WANADOOTransferts = vbFalse
                            passtossy = FISISV_WANADOOlogout()
                            If Not connecte Then
                                passtossy = FISISV_WANADOOclose()
                            End If
                            Exit Function
                        End If

                        '0.93
                        Log("Voir fichiers à mettre à jour " & idfacreel)
                        ' After each practitioner, transvoirfichiersamettreajour runs and only a
                        ' logout follows, so the session stays open for the next practitioner.
                        transvoirfichiersamettreajour()
                        Log("Déconnection " & idfacreel)

                        passtossy = FISISV_WANADOOlogout()

                        If Not connecte Then
                            passtossy = FISISV_WANADOOclose()
                        End If

                    Else
                        ' A failed card check marks the run as failed but does not stop the loop.
                        plusieurstentativesdansetdes = vbFalse
                    End If
                End If
            End If

            royal_mydossier.MoveNext()
        End While
        royal_mydossier.Close()
        If (connecte) Then
            passtossy = FISISV_WANADOOclose()
        End If

        System.Windows.Forms.Cursor.Current = vbnormal

        ' The configuration message appears only for an interactive call where no practitioner had
        ' a Pop3Login.
        If (bJeCause) Then
            If Not (bal2connect) Then
                MsgBox("L'accès à Wanadoo Santé n'a pas été paramétré correctement. Les transferts n'ont pas été effectués.", MsgBoxStyle.Information, "TransCAM")
            End If
        End If

        If (plusieurstentativesdansetdes) Then

            WANADOOTransferts = vbTrue
        Else
            WANADOOTransferts = vbFalse
        End If
    End Function
End Module
