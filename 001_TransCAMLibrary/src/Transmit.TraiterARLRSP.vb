' Processes one file received in a mailbox and records it in RECEPTION_ARL, whose row for the same
' mailbox code and file name makes any later call return -1 at once. The whole file is read into a
' one-field SSVBloc, then the file name decides the handling. "RR" files are read as INI keys and
' update the matching ENVOI_RR row. CSV files starting with C or R, and CNV files, go to
' TransTraiterUnFichierConvention_BALin. ARL files are translated through Fisisv32, and each
' record is stored in ARL and matched to an ENVOI_LOT row whose state and stockage_DES rows are
' updated; RSP files go to RSP.RSPTraiteRSP. The function returns -1 when the file is done or was
' already done, and 0 when translation or processing gives up.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module Transmit
''' <summary>
''' pFile is the bare file name used only for the duplicate check and for choosing the branch by its
''' prefix or suffix, pPathName is the full path actually read, and pCodeBal is stored with the
''' reception row. When AppelAvantEnvoi is True, convention files are skipped without being
''' recorded.
''' </summary>
Public Function TransTraiterUnARLouRSP_BALin(ByVal AppelAvantEnvoi As Boolean, ByVal pFile As String, ByVal pCodeBal As String, ByVal pPathName As String) As Short
    Dim rsfichier As DAO.Recordset 'Recordset sur la table reception_arl ou erreur_transactions
    Dim sSQL As String 'Chaine SQL
    Dim iTempo As Integer 'Variable de temporisation
    Dim iRetour As Integer 'Valeur de retour de la fonction
    ' myssvbloc1 holds one decoded ARL record per loop pass; myssvbloc2 holds the entire raw file
    ' text in its first field.
    Dim myssvbloc1 As SSVBloc
    Dim myssvbloc2 As SSVBloc
    Dim rsarl As DAO.Recordset
    Dim rsenvoi_lot As DAO.Recordset 'Recordset sur la table envoi_lot
    Dim ssql2 As String 'Chaine SQL 3
    Dim rsstockage_des As DAO.Recordset
    Dim valeur_retour As Integer
    Dim sbuffer As String
    ' Fixed 32000-character buffer that FISISV_RecupStruct fills with one ARL record at a time.
    Dim LectureLigneERR As New VB6.FixedLengthString(32000)
    Dim myerrfic As VB6.FixedLengthString
    Dim reponse As Integer
    ' ARL_CODE of the ARL row just created, copied into the matched lot's ENV_CODE_ARL.
    Dim arlcode_rech As Integer
    ' Invoice code taken from the first nine characters of the ARL label and compared with
    ' SDES_CODE to find the invoice to cancel.
    Dim INTcode As Integer
    Dim codeRSP As Integer
    Dim ierreur As Integer
    Dim chaineret As String
    Dim errdatehb As String
    Dim errheurehb As String
    ' REC_CODE of this file's reception row, stamped on every ARL row and on the ENVOI_RR row so
    ' they point back to the received file.
    Dim INTarlcode As Integer
    Dim STRerreur As String
    Dim LibelleRejet As String
    Dim DateRejet As String
    Dim HeureRejet As String
    Dim chainelog As String
    Dim st_recherchersp As DAO.Recordset
    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    'on vérifie que le fichier ARL n'est pas déjà traité
    sSQL = "SELECT * From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_CODEBAL)='" & EchapperQuotesSQL(pCodeBal) & "') AND ((RECEPTION_ARL.REC_NOM_FICHIER)='" & EchapperQuotesSQL(pFile) & "'));"
    ' This dynaset stays open for the whole function: every branch appends the reception row
    ' through it, and every exit path closes it.
    rsfichier = base_envoi.OpenRecordset(sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
    ' An already-recorded file returns -1, the same value as a successful run, so the caller
    ' treats it as done and does not report it again.
    If Not rsfichier.EOF Then
        'le fichier est déjà traité
        System.Windows.Forms.Cursor.Current = Cursors.Default
        TransTraiterUnARLouRSP_BALin = -1
        rsfichier.Close()
        rsfichier = Nothing
        Exit Function
    End If
    'on patiente un peu
    For iTempo = 1 To 100
        ' Pumps pending window messages a hundred times so the wait cursor set above can show
        ' before the blocking work below.
        System.Windows.Forms.Application.DoEvents()
    Next iTempo

    'lecture et aiguillage pour des types de fichiers
    sSQL = "SELECT * FROM ARL"
    ' Opened on the whole ARL table before the branch choice, since only the ARL branch appends to
    ' it but every exit closes it.
    rsarl = base_envoi.OpenRecordset(sSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
    ' Lets the database engine finish pending background work before the reads below.
    DAODBEngine_definst.Idle()

    ' Only errors from here on reach the Erreur handler; the duplicate check and ARL open above
    ' are not covered.
    On Error GoTo Erreur

    ' The single field receives the full file text; it is later serialised by SSVBloc2Buffer for
    ' ARL translation and passed raw to the RSP reader.
    myssvbloc2.FieldsCount = 1
    ReDim myssvbloc2.Fields(1)
    myssvbloc2.Type = 30
    ' File number 1 is read in binary mode in chunks of up to 4096 characters, each appended to
    ' the block field until end of file.
    FileOpen(1, pPathName, OpenMode.Binary)   ' Ouvre le fichier.
    While Not EOF(1)    ' Boucle jusqu'à EOF (End Of File).
        sbuffer = InputString(1, 4096)
        myssvbloc2.Fields(0) = myssvbloc2.Fields(0) & sbuffer
    End While
    FileClose(1)
    ' Only one trailing null character is dropped, so "ABC" followed by a null becomes "ABC".
    If Right(myssvbloc2.Fields(0), 1) = vbNullChar Then
        myssvbloc2.Fields(0) = Left(myssvbloc2.Fields(0), Len(myssvbloc2.Fields(0)) - 1)
    End If
    ' This test comes first, so a file named RR...CSV takes this branch and never reaches the CSV
    ' branch below.
    If Left(UCase(pFile), 2) = "RR" Then 'Recup du fichier d'erreur Lottsv32 
        ' One 255-character buffer is reused for every key; GetPrivateProfileString returns the
        ' count of characters copied, and Left with that count strips the padding, e.g. a value
        ' "12" returns 2 and gives "12".
        myerrfic = New VB6.FixedLengthString(255)
        valeur_retour = GetPrivateProfileString("TransCAM", "InReplyTo", "", myerrfic.Value, 255, pPathName)
        chaineret = Left(myerrfic.Value, valeur_retour)
        valeur_retour = GetPrivateProfileString("TransCAM", "Erreur", "0", myerrfic.Value, 255, pPathName)
        ' A missing Erreur key defaults to "0" and converts to 0; a non-numeric value throws and
        ' ends in the Erreur handler.
        ierreur = Convert.ToInt32(Left(myerrfic.Value, valeur_retour))
        valeur_retour = GetPrivateProfileString("TransCAM", "DateARL", "", myerrfic.Value, 255, pPathName)
        errdatehb = Left(myerrfic.Value, valeur_retour)
        valeur_retour = GetPrivateProfileString("TransCAM", "HeureARL", "", myerrfic.Value, 255, pPathName)
        errheurehb = Left(myerrfic.Value, valeur_retour)
        LibelleRejet = ""
        valeur_retour = GetPrivateProfileString("DIAG", "LIB_REJET", "", myerrfic.Value, 255, pPathName)
        LibelleRejet = Left(myerrfic.Value, valeur_retour)
        ' Each two-character pair that UTF-8 text produces when read as single-byte characters is
        ' swapped for its accented letter, e.g. "Ã" followed by Chr(169) becomes "é"; labels of
        ' two characters or fewer are left untouched.
        If LibelleRejet.Length > 2 Then ' On a un accent
            LibelleRejet = LibelleRejet.Replace("Ã" & Chr(170), "ê")
            LibelleRejet = LibelleRejet.Replace("Ã" & Chr(168), "è")
            LibelleRejet = LibelleRejet.Replace("Ã" & Chr(169), "é")
            LibelleRejet = LibelleRejet.Replace("Ã" & Chr(160), "à")
            LibelleRejet = LibelleRejet.Replace("Ã" & Chr(167), "ç")
            LibelleRejet = LibelleRejet.Replace("Ã" & Chr(187), "û")
            LibelleRejet = LibelleRejet.Replace("Ã" & Chr(171), "ë")
        End If
        DateRejet = ""
        valeur_retour = GetPrivateProfileString("DIAG", "DATE_REJET", "", myerrfic.Value, 255, pPathName)
        DateRejet = Left(myerrfic.Value, valeur_retour)
        HeureRejet = ""
        valeur_retour = GetPrivateProfileString("DIAG", "HEURE_REJET", "", myerrfic.Value, 255, pPathName)
        HeureRejet = Left(myerrfic.Value, valeur_retour)
        ' The reception row is written before the ENVOI_RR lookup, so the file counts as processed
        ' even when no send row matches.
        rsfichier.AddNew()
        rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
        rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
        rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
        rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
        rsfichier.Update(1)
        ' The new row's generated REC_CODE is read by moving to the last record of the dynaset.
        rsfichier.MoveLast()
        INTarlcode = rsfichier.Fields("REC_CODE").Value
        ' ENVOI_RR is read through bdd rather than base_envoi, matching ENV_RSS_SUJET to the
        ' InReplyTo value; only the first matching row is edited.
        st_recherchersp = bdd.OpenRecordset("select * from ENVOI_RR where ENV_RSS_SUJET='" & EchapperQuotesSQL(chaineret) & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not st_recherchersp.EOF Then
            st_recherchersp.Edit()
            ' The rejection timestamp is set only when DATE_REJET is present, joining the date and
            ' time with a space before CDate.
            If DateRejet.Length > 0 Then
                st_recherchersp.Fields("ENV_DATE_ARL").Value = CDate(DateRejet & " " & HeureRejet)
            End If
            st_recherchersp.Fields("ENV_DATE_RECEPT_ARL").Value = Today & " " & TimeOfDay
            st_recherchersp.Fields("ENV_CODE_ARL").Value = INTarlcode
            st_recherchersp.Fields("ENV_CODE_ERREUR").Value = ierreur
            st_recherchersp.Fields("ENV_TEXTE_ERREUR").Value = LibelleRejet
            ' Any positive error code sets state 5 and not accepted; 0 or a negative code sets
            ' state 4 and accepted, e.g. Erreur=0 gives 4 and True.
            If ierreur > 0 Then
                st_recherchersp.Fields("ENV_ETAT").Value = 5
                st_recherchersp.Fields("ENV_ACCEPTE").Value = False
            Else
                st_recherchersp.Fields("ENV_ETAT").Value = 4
                st_recherchersp.Fields("ENV_ACCEPTE").Value = True
            End If
            st_recherchersp.Update(1)
            ' Counted only when a send row was found and updated.
            trans_nbArlRR += 1
        End If
        st_recherchersp.Close()
        st_recherchersp = Nothing
    ElseIf ((Right(UCase(pFile), 3) = "CSV") And ((Left(UCase(pFile), 1) = "C") Or Left(UCase(pFile), 1) = "R")) Then 'API Fiscale et Confraternelles et RR
        If Not AppelAvantEnvoi Then
            ' The reception row is written only when conversion reports success, so a failed or
            ' skipped file is not recorded and is handled again on a later call.
            If TransTraiterUnFichierConvention_BALin(pPathName) Then
                rsfichier.AddNew()
                rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
                rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
                rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
                rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
                rsfichier.Update(1)
            End If
        End If
    Else
        ' The branch is chosen from the first three characters of the upper-cased file name.
        Select Case Left(UCase(pFile), 3)
            Case "ARL"
                ' The whole file is serialised back to a buffer and handed to the translator with
                ' its length; the translated records are fetched afterwards by FISISV_RecupStruct.
                STRerreur = SSVBloc2Buffer(myssvbloc2)
                valeur_retour = Fisisv32.FISISV_TraduireARL(STRerreur, Len(STRerreur))
                ' Any return other than 64768 goes to TrapSSVError; processing stops only when
                ' that returns non-zero, and continues normally when it returns 0.
                If valeur_retour <> 64768 Then
                    'attention ATTENTION , ATTENTION
                    'Ce code ne doit jamais se produire. Il permet de vérifier que le code SSV reçu est bon. 
                    'Il est cependant possible que certains fichiers ARL reçus sont corrompus du à un bug de Microsoft
                    'le mercredi 16 octobre 2002.
                    'En théorie si ce bug apparaît, avec cette routine de vérification du code SSV reçu, le fichier ARL
                    'ne sera pas traité et restera sur la boite aux lettres du magasinier pour être traité de manière
                    'ultérieure si Microsoft fournit un patche permettant de dé-corrompre le fichier ARL du serveur LOTT SSV.
                    'Toutefois, pour éviter de perdre les quelques ARL corrompus, si le code SSV n'est pas bon, il est donc
                    'traité pour ne pas risquer de rejet et de perte de données s'il n'est pas traité au bon moment sur le serveur.
                    If Fisisv32.TrapSSVError(valeur_retour) <> 0 Then
                        ' The file is counted as treated even though it is abandoned here without
                        ' a reception row.
                        iARLTraites = iARLTraites + 1
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        ' An empty file is deleted after the message; a non-empty one is kept on
                        ' disk with a warning to delete it by hand.
                        If TailleFichier(pPathName) = 0 Then
                            MsgBox("Le fichier retour " & pPathName & " est vide. Ceci est probablement du à la perte d'une pièce jointe lors de l'acheminement du message original par votre fournisseur internet." & vbCrLf & vbCrLf & "Ce fichier va être supprimé automatiquement par TransCAM.", MsgBoxStyle.Information, "TransCAM")
                            DetruireFichier(pPathName)
                        Else
                            MsgBox("Le fichier retour " & pPathName & " n'a pas pu être traduit. Ceci est probablement du à la perte d'une partie de la pièce jointe lors de l'acheminement du message original par votre fournisseur internet." & vbCrLf & "Il est fortement conseillé de supprimer ce fichier.", MsgBoxStyle.Exclamation, "TransCAM")
                        End If
                        TransTraiterUnARLouRSP_BALin = 0
                        rsfichier.Close()
                        rsfichier = Nothing
                        rsarl.Close()
                        rsarl = Nothing
                        Exit Function
                    End If
                End If
                iARLTraites = iARLTraites + 1
                'on rajoute l'ARL dans la table reception_arl
                rsfichier.AddNew()
                rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
                rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
                rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
                rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
                rsfichier.Update(1)
                rsfichier.MoveLast()
                INTarlcode = rsfichier.Fields("REC_CODE").Value
                'vidage de la table ARL
                reponse = 0
                Do
                    ' The buffer is reset to spaces before each call so text from a longer
                    ' previous record cannot remain after a shorter one.
                    LectureLigneERR.Value = New String(" "c, 32000)
                    ret = Fisisv32.FISISV_RecupStruct(reponse, LectureLigneERR.Value, 32000)

                    ' On abort the reception row and the ARL rows already added stay written, so
                    ' the duplicate check skips this file on a later call.
                    If ret <> 31 And ret <> -4 Then
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        ret = Fisisv32.TrapSSVError(ret)
                        TransTraiterUnARLouRSP_BALin = 0
                        rsfichier.Close()
                        rsfichier = Nothing
                        rsarl.Close()
                        rsarl = Nothing
                        Exit Function
                    End If
                    If ret = 31 Then
                        ' Decoded fields, by how they are stored below: 0 number, 1 creation date,
                        ' 2 sender type, 3 sender, 4 recipient, 5 lot number, 6 reception date, 7
                        ' processing code type, 8 processing code, 9 processing label.
                        myssvbloc1 = SSVBuffer2Bloc(LectureLigneERR.Value)
                        ' An empty row is saved first so its generated ARL_CODE can be read, then
                        ' reopened for editing; the filled row is saved by the Update at the end
                        ' of this pass.
                        rsarl.AddNew()
                        rsarl.Update(1)
                        rsarl.MoveLast()
                        rsarl.Edit()

                        arlcode_rech = rsarl.Fields("ARL_CODE").Value
                        rsarl.Fields("ARL_CODE_RECEPTION").Value = INTarlcode
                        rsarl.Fields("ARL_NUMERO").Value = Val(myssvbloc1.Fields(0))
                        ' Optional fields are written only when non-empty, otherwise the column
                        ' keeps its default.
                        If Len(myssvbloc1.Fields(1)) > 0 Then rsarl.Fields("ARL_DATE_CREATION").Value = DateSSVToDateDB(myssvbloc1.Fields(1))
                        rsarl.Fields("ARL_TYPE_EMETTEUR").Value = Val(myssvbloc1.Fields(2))
                        If Len(myssvbloc1.Fields(3)) > 0 Then rsarl.Fields("ARL_EMETTEUR").Value = myssvbloc1.Fields(3)
                        If Len(myssvbloc1.Fields(4)) > 0 Then rsarl.Fields("ARL_NO_DESTINATAIRE").Value = myssvbloc1.Fields(4)
                        rsarl.Fields("ARL_NO_LOT").Value = Val(myssvbloc1.Fields(5))
                        If Len(myssvbloc1.Fields(6)) > 0 Then rsarl.Fields("ARL_DATE_RECEPT").Value = DateSSVToDateDB(myssvbloc1.Fields(6))
                        If Len(myssvbloc1.Fields(7)) > 0 Then rsarl.Fields("ARL_TYPE_CODE_TRAIT").Value = myssvbloc1.Fields(7)
                        If Len(Trim(myssvbloc1.Fields(8))) > 0 Then rsarl.Fields("ARL_CODE_TRAIT").Value = Trim(myssvbloc1.Fields(8))
                        If Len(myssvbloc1.Fields(9)) > 0 Then rsarl.Fields("ARL_LIBELLE_TRAIT").Value = myssvbloc1.Fields(9)
                        Dim pSQL As String
                        ' When the lot number evaluates to 0, the lot is matched on sender, the
                        ' text ENV_ARL_NO_LOT_DRE and the trimmed recipient. Otherwise it is
                        ' matched on sender type, sender, numeric lot number and the recipient
                        ' from its seventh character, e.g. "123456789" gives "789". Only lots in
                        ' states 1, 2, 3, 5 or 6 qualify, and ordering by ENV_CODE makes the
                        ' lowest code the one edited.
                        If Val(myssvbloc1.Fields(5)) = 0 Then
                            pSQL = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_CODE_ARL, ENVOI_LOT.ENV_DATE_ARL, ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_ARL_TYPE_EMET, ENVOI_LOT.ENV_ARL_EMETTEUR, ENVOI_LOT.ENV_ARL_NO_DEST, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_ENVOI , ENVOI_LOT.ENV_IDENT_LOT , ENVOI_LOT.ENV_BLOC From ENVOI_LOT WHERE ( (ENVOI_LOT.ENV_ARL_EMETTEUR='" & EchapperQuotesSQL(myssvbloc1.Fields(3)) & "') AND (ENVOI_LOT.ENV_ARL_NO_LOT_DRE='" & EchapperQuotesSQL(Trim(myssvbloc1.Fields(5))) & "') AND (ENVOI_LOT.ENV_ARL_NO_DEST='" & EchapperQuotesSQL(Trim(myssvbloc1.Fields(4))) & "') AND ((ENVOI_LOT.ENV_ETAT)=1 Or (ENVOI_LOT.ENV_ETAT)=2 Or (ENVOI_LOT.ENV_ETAT)=3 Or (ENVOI_LOT.ENV_ETAT)=5 Or (ENVOI_LOT.ENV_ETAT)=6)) ORDER BY ENVOI_LOT.ENV_CODE;"
                        Else
                            pSQL = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_CODE_ARL, ENVOI_LOT.ENV_DATE_ARL, ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_ARL_TYPE_EMET, ENVOI_LOT.ENV_ARL_EMETTEUR, ENVOI_LOT.ENV_ARL_NO_DEST, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_ENVOI , ENVOI_LOT.ENV_IDENT_LOT , ENVOI_LOT.ENV_BLOC From ENVOI_LOT WHERE ( ((ENVOI_LOT.ENV_ARL_TYPE_EMET)=" & Val(myssvbloc1.Fields(2)) & ") AND ((ENVOI_LOT.ENV_ARL_EMETTEUR)='" & EchapperQuotesSQL(myssvbloc1.Fields(3)) & "') AND ((ENVOI_LOT.ENV_ARL_NO_DEST)='" & EchapperQuotesSQL(Mid(myssvbloc1.Fields(4), 7)) & "') AND ((ENVOI_LOT.ENV_ARL_NO_LOT)=" & Val(myssvbloc1.Fields(5)) & ") AND ((ENVOI_LOT.ENV_ETAT)=1 Or (ENVOI_LOT.ENV_ETAT)=2 Or (ENVOI_LOT.ENV_ETAT)=3 Or (ENVOI_LOT.ENV_ETAT)=5 Or (ENVOI_LOT.ENV_ETAT)=6)) ORDER BY ENVOI_LOT.ENV_CODE;"
                        End If
                        rsenvoi_lot = base_envoi.OpenRecordset(pSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
                        ' The fallback query loosens the match: the lot-0 case drops the recipient
                        ' test, and the other case compares ENV_ARL_NO_DEST_2 instead of
                        ' ENV_ARL_NO_DEST.
                        If rsenvoi_lot.EOF Then
                            rsenvoi_lot.Close()
                            rsenvoi_lot = Nothing
                            If Val(myssvbloc1.Fields(5)) = 0 Then
                                pSQL = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_CODE_ARL, ENVOI_LOT.ENV_DATE_ARL, ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_ARL_TYPE_EMET, ENVOI_LOT.ENV_ARL_EMETTEUR, ENVOI_LOT.ENV_ARL_NO_DEST, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_ENVOI , ENVOI_LOT.ENV_IDENT_LOT , ENVOI_LOT.ENV_BLOC From ENVOI_LOT WHERE ((ENVOI_LOT.ENV_ARL_EMETTEUR='" & EchapperQuotesSQL(myssvbloc1.Fields(3)) & "') AND (ENVOI_LOT.ENV_ARL_NO_LOT_DRE='" & EchapperQuotesSQL(Trim(myssvbloc1.Fields(5))) & "') AND ((ENVOI_LOT.ENV_ETAT)=1 Or (ENVOI_LOT.ENV_ETAT)=2 Or (ENVOI_LOT.ENV_ETAT)=3 Or (ENVOI_LOT.ENV_ETAT)=5 Or (ENVOI_LOT.ENV_ETAT)=6 )) ORDER BY ENVOI_LOT.ENV_CODE;"
                            Else
                                pSQL = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_CODE_ARL, ENVOI_LOT.ENV_DATE_ARL, ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_ARL_TYPE_EMET, ENVOI_LOT.ENV_ARL_EMETTEUR, ENVOI_LOT.ENV_ARL_NO_DEST, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_ENVOI , ENVOI_LOT.ENV_IDENT_LOT , ENVOI_LOT.ENV_BLOC From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_ARL_TYPE_EMET)=" & Val(myssvbloc1.Fields(2)) & ") AND ((ENVOI_LOT.ENV_ARL_EMETTEUR)='" & EchapperQuotesSQL(myssvbloc1.Fields(3)) & "') AND ((ENVOI_LOT.ENV_ARL_NO_DEST_2)='" & EchapperQuotesSQL(Mid(myssvbloc1.Fields(4), 7)) & "') AND ((ENVOI_LOT.ENV_ARL_NO_LOT)=" & Val(myssvbloc1.Fields(5)) & ") AND ((ENVOI_LOT.ENV_ETAT)=1 Or (ENVOI_LOT.ENV_ETAT)=2 Or (ENVOI_LOT.ENV_ETAT)=3 Or (ENVOI_LOT.ENV_ETAT)=5 Or (ENVOI_LOT.ENV_ETAT)=6 )) ORDER BY ENVOI_LOT.ENV_CODE;"
                            End If
                            rsenvoi_lot = base_envoi.OpenRecordset(pSQL, DAO.RecordsetTypeEnum.dbOpenDynaset)
                            Log("Deuxième sélection nécessaire lors du rapprochement LOTS/ARL")
                        End If
                        If rsenvoi_lot.EOF Then
                            ' With no matching lot the ARL row is still saved, but ARL_LOT_MAJ
                            ' stays unset and no invoice is touched.
                            Log("Erreur de rapprochement lot " & myssvbloc1.Fields(5) & " de l'émetteur " & myssvbloc1.Fields(3) & " et ARL  " & pPathName)
                        Else
                            Log("Rapprochement lot " & rsenvoi_lot.Fields("env_code").Value & "/" & myssvbloc1.Fields(5) & " de l'émetteur " & myssvbloc1.Fields(3) & " et ARL " & pPathName)
                            trans_nbarl = trans_nbarl + 1
                            'Sortie de l'enregistrement ARL dans la table ARL
                            rsarl.Fields("ARL_LOT_MAJ").Value = True 'True
                            rsenvoi_lot.Edit()
                            ' An empty processing code sets ARLRECU; a code starting 5001 or 5002
                            ' sets ATRAITERMANUELLEMENT and logs a processing error; any other
                            ' code sets ARLRECU here, which the negative-ARL test below may still
                            ' override.
                            If videsinull(rsarl.Fields("ARL_CODE_TRAIT")) = "" Then
                                rsenvoi_lot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU
                            ElseIf Left(rsarl.Fields("ARL_CODE_TRAIT").Value, 4) = "5001" Or Left(rsarl.Fields("ARL_CODE_TRAIT").Value, 4) = "5002" Then
                                rsenvoi_lot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT
                                chainelog = "Ce lot a reçu un ARL négatif de type 5001 (Lot créé depuis plus de 90 jours) ou 5002 (Lot postdaté de plus de 2 jours). Le traitement de ce lot doit se poursuivre manuellement. L'état de ce lot est maintenant 'A traiter manuellement'."
                                TransGenererErreurTraitement(0, rsenvoi_lot.Fields("ENV_CODE").Value, "Ce lot a reçu un ARL négatif de type 5001 ou 5002", chainelog, DBNull.Value, DBNull.Value, DBNull.Value)
                            Else
                                rsenvoi_lot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU
                            End If
                            rsenvoi_lot.Fields("ENV_DATE_ARL").Value = DateSSVToDateDB(myssvbloc1.Fields(1))
                            rsenvoi_lot.Fields("ENV_DATE_RECEPT_ARL").Value = Now
                            rsenvoi_lot.Fields("ENV_CODE_ARL").Value = arlcode_rech
                            ' Only an empty processing code marks the lot accepted; a negative ARL
                            ' leaves ENV_ACCEPTE as it was.
                            If Len(Trim(myssvbloc1.Fields(8))) = 0 Then ' cas d'un ARL positif 
                                rsenvoi_lot.Fields("ENV_ACCEPTE").Value = True
                            Else ' ARL NEGATIF
                                ' une erreur est survenue donc on ne croit pas qu'il à été accepté !
                                If NullDonneZero(rsenvoi_lot.Fields("NB_TRANS")) >= iNbMaxTransLot Then
                                    rsenvoi_lot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT ' car trop de transmissions
                                    chainelog = " Vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
                                    TransGenererErreurTraitement(0, rsenvoi_lot.Fields("ENV_CODE").Value, "Ce lot n'a toujours pas reçu d'ARL positif après " & NullDonneZero(rsenvoi_lot.Fields("NB_TRANS")) & " transmissions.", chainelog, DBNull.Value, DBNull.Value, DBNull.Value)
                                Else
                                    chainelog = "Vous devez supprimer ce lot et remettre en lot les factures qu'il contient."
                                    TransGenererErreurTraitement(0, rsenvoi_lot.Fields("ENV_CODE").Value, "Ce lot a reçu un ARL négatif.", chainelog, DBNull.Value, DBNull.Value, DBNull.Value)
                                End If
                            End If
                            ' The invoice query is built here from the lot's ENV_CODE but opened
                            ' only after the processing-code handling that sets INTcode.
                            ssql2 = "SELECT DISTINCTROW stockage_des.SDES_CODE, stockage_DES.SDES_ARL, stockage_DES.SDES_DATE_ARL, stockage_DES.SDES_ACCEPTEE, stockage_des.SDES_ANNULEE, stockage_des.SDES_ATRAITERMAN, stockage_DES.SDES_NO_LOT From stockage_DES WHERE (((stockage_DES.SDES_NO_LOT)=" & rsenvoi_lot.Fields("ENV_CODE").Value & "));"

                            ' For each of these five codes the invoice code is Val of the first
                            ' nine label characters, e.g. "000012345 ..." gives 12345. If the
                            ' label contains DRE in any case, a non-zero DREassociee result
                            ' replaces it. Other codes leave INTcode unchanged.
                            If Not videsinull(rsarl.Fields("ARL_CODE_TRAIT")) = "" Then
                                Select Case Left(rsarl.Fields("ARL_CODE_TRAIT").Value, 4)
                                    Case "1002" 'Structure FSE KO
                                        'il faut annuler la facture incriminée
                                        'Il faut facture parasite
                                        INTcode = Val(Left(rsarl.Fields("ARL_LIBELLE_TRAIT").Value, 9))
                                        If InStr(UCase(rsarl.Fields("ARL_LIBELLE_TRAIT").Value), "DRE") > 0 Then
                                            iRetour = DREassociee(INTcode)
                                            If iRetour Then INTcode = iRetour
                                        End If
                                        chainelog = "Ce lot a reçu un ARL négatif de type 1002 (Structure FSE incorrecte). La facture incriminée a été annulée automatiquement. Vous devez imprimer et traiter cette facture manuellement."
                                        TransGenererErreurTraitement(INTcode, rsenvoi_lot.Fields("ENV_CODE").Value, "Ce lot a reçu un ARL négatif de type 1002", chainelog, DBNull.Value, DBNull.Value, DBNull.Value)
                                    Case "2004" 'Fin de lot KO
                                        'il faut annuler la facture incriminée
                                        'Il faut facture parasite
                                        INTcode = Val(Left(rsarl.Fields("ARL_LIBELLE_TRAIT").Value, 9))
                                        If InStr(UCase(rsarl.Fields("ARL_LIBELLE_TRAIT").Value), "DRE") > 0 Then
                                            iRetour = DREassociee(INTcode)
                                            If iRetour Then INTcode = iRetour
                                        End If
                                        chainelog = "Ce lot a reçu un ARL négatif de type 2004 (Fin de lot incorrecte). La facture incriminée a été annulée automatiquement. Vous devez imprimer et traiter cette facture manuellement."
                                        TransGenererErreurTraitement(INTcode, rsenvoi_lot.Fields("ENV_CODE").Value, "Ce lot a reçu un ARL négatif de type 2004", chainelog, DBNull.Value, DBNull.Value, DBNull.Value)
                                    Case "2500" 'FSE KO
                                        'il faut annuler la facture incriminée
                                        'Il faut facture parasite
                                        INTcode = Val(Left(rsarl.Fields("ARL_LIBELLE_TRAIT").Value, 9))
                                        If InStr(UCase(rsarl.Fields("ARL_LIBELLE_TRAIT").Value), "DRE") > 0 Then
                                            iRetour = DREassociee(INTcode)
                                            If iRetour Then INTcode = iRetour
                                        End If
                                        chainelog = "Ce lot a reçu un ARL négatif de type 2500 (FSE ou DRE avec déchiffrement impossible). La facture incriminée a été annulée automatiquement. Vous devez imprimer et traiter cette facture manuellement."
                                        TransGenererErreurTraitement(INTcode, rsenvoi_lot.Fields("ENV_CODE").Value, "Ce lot a reçu un ARL négatif de type 2500", chainelog, DBNull.Value, DBNull.Value, DBNull.Value)
                                    Case "2501" 'FSE KO
                                        INTcode = Val(Left(rsarl.Fields("ARL_LIBELLE_TRAIT").Value, 9))
                                        If InStr(UCase(rsarl.Fields("ARL_LIBELLE_TRAIT").Value), "DRE") > 0 Then
                                            iRetour = DREassociee(INTcode)
                                            If iRetour Then INTcode = iRetour
                                        End If
                                        chainelog = "Ce lot a reçu un ARL négatif de type 2501 (FSE ou DRE avec chiffrement erroné). La facture incriminée a été annulée automatiquement. Vous devez imprimer et traiter cette facture manuellement."
                                        TransGenererErreurTraitement(INTcode, rsenvoi_lot.Fields("ENV_CODE").Value, "Ce lot a reçu un ARL négatif de type 2501", chainelog, DBNull.Value, DBNull.Value, DBNull.Value)
                                    Case "3002" ' CPS en oppositon donc on annule automatiquement
                                        'il faut annuler la facture incriminée
                                        'Il faut facture parasite
                                        INTcode = Val(Left(rsarl.Fields("ARL_LIBELLE_TRAIT").Value, 9))
                                        If InStr(UCase(rsarl.Fields("ARL_LIBELLE_TRAIT").Value), "DRE") > 0 Then
                                            iRetour = DREassociee(INTcode)
                                            If iRetour Then INTcode = iRetour
                                        End If
                                        chainelog = "Ce lot a reçu un ARL négatif de type 3002 (CPS en opposition). La facture incriminée a été annulée automatiquement. Il est conseillé d'imprimer et de traiter cette facture manuellement."
                                        TransGenererErreurTraitement(INTcode, rsenvoi_lot.Fields("ENV_CODE").Value, "Ce lot a reçu un ARL négatif de type 3002", chainelog, DBNull.Value, DBNull.Value, DBNull.Value)
                                End Select
                            End If 'ARL_CODE_TRAIT
                            ' Every invoice row of the lot is flagged as having an ARL, with the
                            ' lot's reception time. The row whose SDES_CODE equals INTcode is
                            ' marked cancelled and for manual handling. Rows are marked accepted
                            ' only for a positive ARL, and ARL_FSE_MAJ is set only when the lot
                            ' has at least one row.
                            rsstockage_des = base_envoi.OpenRecordset(ssql2, DAO.RecordsetTypeEnum.dbOpenDynaset)
                            While Not rsstockage_des.EOF
                                rsarl.Fields("ARL_FSE_MAJ").Value = True
                                rsstockage_des.Edit()
                                If rsstockage_des.Fields("SDES_CODE").Value = INTcode Then
                                    rsstockage_des.Fields("SDES_ANNULEE").Value = True
                                    rsstockage_des.Fields("SDES_ATRAITERMAN").Value = True
                                End If
                                rsstockage_des.Fields("SDES_ARL").Value = True
                                ' Takes the reception time assigned to the lot above, while it is
                                ' still being edited, so the lot and its invoices share one
                                ' timestamp.
                                rsstockage_des.Fields("SDES_DATE_ARL").Value = rsenvoi_lot.Fields("ENV_DATE_RECEPT_ARL").Value
                                If Len(Trim(myssvbloc1.Fields(8))) = 0 Then
                                    rsstockage_des.Fields("SDES_ACCEPTEE").Value = True
                                End If
                                rsstockage_des.Update(1)
                                rsstockage_des.MoveNext()
                            End While
                            ' The lot row is saved only after all its invoice rows have been
                            ' updated.
                            rsenvoi_lot.Update(1)
                            rsstockage_des.Close()
                            rsstockage_des = Nothing
                        End If
                        rsenvoi_lot.Close()
                        rsenvoi_lot = Nothing
                        ' The ARL row is saved whether or not a lot was matched.
                        rsarl.Update(1)
                    End If
                    reponse = reponse + 1
                Loop While ret = 31
            Case "ART"
                ' ART, ETA, ETR and ETC files are only recorded as received; their content is not
                ' read.
                rsfichier.AddNew()
                rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
                rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
                rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
                rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
                rsfichier.Update(1)
            Case "ETA"
                rsfichier.AddNew()
                rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
                rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
                rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
                rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
                rsfichier.Update(1)
            Case "ETR"
                rsfichier.AddNew()
                rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
                rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
                rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
                rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
                rsfichier.Update(1)
            Case "ETC"
                rsfichier.AddNew()
                rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
                rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
                rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
                rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
                rsfichier.Update(1)
            Case "CNV"
                ' Handled like the CSV branch: converted only when not called before sending, and
                ' recorded only on success.
                If Not AppelAvantEnvoi Then
                    If TransTraiterUnFichierConvention_BALin(pPathName) Then
                        rsfichier.AddNew()
                        rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
                        rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
                        rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
                        rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
                        rsfichier.Update(1)
                    End If
                End If
            Case "RSP"
                Log("Traitement du RSP : " & pPathName)
                trans_nbrsp = trans_nbrsp + 1
                ' The raw file text goes to the RSP reader, which returns codeRSP; any result
                ' other than -1 aborts with 0 and leaves the file unrecorded.
                If RSP.RSPTraiteRSP(myssvbloc2.Fields(0), codeRSP) <> -1 Then
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    TransTraiterUnARLouRSP_BALin = 0
                    rsfichier.Close()
                    rsfichier = Nothing
                    rsarl.Close()
                    rsarl = Nothing
                    Exit Function
                End If
                ' codeRSP + 1 is queued in rsparapprocher, the array being created on first use
                ' and grown by one otherwise, e.g. {5} with codeRSP 7 becomes {5, 8}.
                If rsparapprocher Is Nothing Then
                    ReDim rsparapprocher(0)
                    rsparapprocher(0) = codeRSP + 1
                Else
                    ReDim Preserve rsparapprocher(UBound(rsparapprocher) + 1)
                    rsparapprocher(UBound(rsparapprocher)) = codeRSP + 1
                End If
                iARLTraites = iARLTraites + 1
                rsfichier.AddNew()
                ' REC_CODE is set explicitly to codeRSP + 1 instead of being generated, so the
                ' reception row carries the same value queued in rsparapprocher.
                rsfichier.Fields("REC_CODE").Value = codeRSP + 1
                INTarlcode = rsfichier.Fields("REC_CODE").Value
                rsfichier.Fields("REC_CODEBAL").Value = pCodeBal
                rsfichier.Fields("REC_NOM_FICHIER").Value = pFile
                rsfichier.Fields("REC_CHEMIN_FICHIER").Value = pPathName
                rsfichier.Fields("REC_DATE_RECEPT").Value = Today & " " & TimeOfDay
                rsfichier.Update(1)
            ' An unknown file is only logged and not recorded, so each later call sees it again,
            ' yet this call still returns -1.
            Case Else
                'pas bon type pour BALin
                Log("Fichier de type inconnu dans la boite aux lettres : " & pPathName)
        End Select 'End select Message bien reçu
    End If

    System.Windows.Forms.Cursor.Current = Cursors.Default
    DAODBEngine_definst.Idle()
    ' After an RSP file, when traiterretours is set and varag2035n is not empty, that file is
    ' appended to if it exists. Otherwise it is created when its folder exists or the path has no
    ' backslash; if neither holds, nothing is written.
    If Left(UCase(pFile), 3) = "RSP" Then
        If traiterretours Then
            If Not UCase(varag2035n) = "" Then
                Dim nRecinputFileSize As Boolean
                If Dir(varag2035n) <> "" Then
                    FileOpen(3, varag2035n, OpenMode.Append)
                    nRecinputFileSize = True
                Else
                    ' InStrRev gives 0 when the path has no backslash, which counts as False.
                    If InStrRev(varag2035n, "\") Then
                        ' The folder part is taken up to and including the last backslash and
                        ' checked with a directory attribute.
                        If Dir(Left(varag2035n, InStrRev(varag2035n, "\")), FileAttribute.Directory) <> "" Then
                            FileOpen(3, varag2035n, OpenMode.Output)
                            nRecinputFileSize = True
                        End If
                    Else
                        FileOpen(3, varag2035n, OpenMode.Output)
                        nRecinputFileSize = True
                    End If
                End If
                If nRecinputFileSize Then
                    ' transfertRSP receives the highest REC_CODE in reception_arl, 0 when the
                    ' table gives null, and runs while file number 3 is open; the file is closed
                    ' only after it returns.
                    Dim erpfic As DAO.Recordset = base_envoi.OpenRecordset("select max(REC_CODE) as [maxcode] from reception_arl", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    transfertRSP(zerosinull(erpfic.Fields("maxcode")), 6)
                    erpfic.Close()
                    FileClose(3)
                End If
            End If
        End If
    End If
    'On cloture dans le state
    rsfichier.Close()
    rsfichier = Nothing
    rsarl.Close()
    rsarl = Nothing
    ' Success shares -1 with the already-processed case at the top.
    TransTraiterUnARLouRSP_BALin = -1
    Exit Function
' The error is reported, the ENVOI_RR recordset is closed if it was opened, and False is returned,
' which the Short result holds as 0.
Erreur:
    erreur("Erreur dans la fonction TransTraiterUnARLouRSP_BALin")
    If Not st_recherchersp Is Nothing Then
        st_recherchersp.Close()
        st_recherchersp = Nothing
    End If
    'On cloture dans le state
    TransTraiterUnARLouRSP_BALin = False
    rsfichier.Close()
    rsfichier = Nothing
    rsarl.Close()
    rsarl = Nothing
    Exit Function

End Function

''' <summary>
''' Doubles each single quote so the value can sit inside a quoted SQL literal, e.g. "l'ARL" becomes
''' "l''ARL".
''' </summary>
Private Function EchapperQuotesSQL(ByVal valeur As String) As String
    Return Replace(valeur, "'", "''")
End Function

End Module
