Imports DAO

''' <summary>
''' Manual handling of a transmission lot, called from the outbox through interface_entree_Transmission:
''' deletion, forced acceptance or refusal, and closing a lot handled by hand. Each function positions
''' rsListeLot on the lot, asks for confirmation, and returns True when the lot was changed, so the
''' caller reloads its list.
''' </summary>
Module mGestionLot

    ''' <summary>
    ''' Deletes the lot. A lot being sent whose transmission file is already prepared is kept. The FSEs of
    ''' a lot that was not accepted go back to 'Signée' and can join another lot; those of an accepted lot
    ''' are left as they are.
    ''' </summary>
    Public Function supprimerLot(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        On Error GoTo label_err
        Dim SQL_fse As String
        Dim rsFSE As DAO.Recordset
        Dim sMsg As String
        Dim iRetour As Object

        rsListeLot.FindFirst("env_code = " & Format(numLot, "0"))
        If rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ENVOIEC And Len(NullDonneVide(rsListeLot.Fields("ENV_FICHIER"))) > 0 Then
            MsgBox("TransCAM a déjà préparé la télétransmission de ce lot. Il vous est impossible de le supprimer.", MsgBoxStyle.Exclamation, "TransCAM")
            Return False
        End If

        sMsg = "Vous allez supprimer le lot N° " & rsListeLot.Fields("ENV_CODE").Value
        If rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU And rsListeLot.Fields("ENV_ACCEPTE").Value = True Then
            If rsListeLot.Fields("ENV_NBRE_FSE").Value = 1 Then
                sMsg = sMsg & " qui contient une feuille de soins acceptée par la CAM. "
            Else
                sMsg = sMsg & " qui contient " & rsListeLot.Fields("ENV_NBRE_FSE").Value & " feuilles de soins acceptées par la CAM. "
            End If
        Else
            If rsListeLot.Fields("ENV_NBRE_FSE").Value = 1 Then
                sMsg = sMsg & " qui contient une feuille de soins. Cette feuille de soins va revenir à l'état 'Signée' et pourra être réintégrée dans un autre lot. "
            Else
                sMsg = sMsg & " qui contient " & rsListeLot.Fields("ENV_NBRE_FSE").Value & " feuilles de soins. Ces feuilles de soins vont revenir à l'état 'Signées' et pourront être réintégrées dans un autre lot. "
            End If
        End If
        sMsg = sMsg & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
        iRetour = MsgBox(sMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM")
        If iRetour <> MsgBoxResult.Yes Then Return False

        DAODBEngine_definst.BeginTrans()
        On Error GoTo label_trans
        If rsListeLot.Fields("ENV_ETAT").Value <> EtatLot.ETATLOT_ARLRECU Or rsListeLot.Fields("ENV_ACCEPTE").Value <> True Then
            ' The lot's code stays in SDES_ANCIEN_NO_LOT only if the lot was transmitted at least once.
            SQL_fse = "select * from stockage_DES where (SDES_NO_LOT = " & rsListeLot.Fields("ENV_CODE").Value & ")"
            rsFSE = bdd.OpenRecordset(SQL_fse)
            Do Until rsFSE.EOF
                rsFSE.Edit()
                rsFSE.Fields("SDES_NO_LOT").Value = 0
                rsFSE.Fields("SDES_TRANS_EN_COURS").Value = False
                rsFSE.Fields("SDES_TRANS_DEMANDEE").Value = False
                rsFSE.Fields("SDES_TRANSMISE").Value = False
                rsFSE.Fields("SDES_ARL").Value = False
                rsFSE.Fields("SDES_ACCEPTEE").Value = False
                If zerosinull(rsListeLot.Fields("NB_TRANS")) > 0 Then
                    rsFSE.Fields("SDES_ANCIEN_NO_LOT").Value = rsListeLot.Fields("ENV_CODE").Value
                Else
                    rsFSE.Fields("SDES_ANCIEN_NO_LOT").Value = System.DBNull.Value
                End If
                rsFSE.Update()
                rsFSE.MoveNext()
            Loop
            rsFSE.Close()
        End If
        rsListeLot.Delete()
        DAODBEngine_definst.CommitTrans()
        Return True

label_trans:
        DAODBEngine_definst.Rollback()
        erreur("")
label_err:
        Return False
    End Function

    ''' <summary>
    ''' A refused lot (ARL received, not accepted) goes to manual handling: its FSEs stay refused and a
    ''' processing entry asks for a paper duplicate. Any other lot is accepted by hand with its FSEs.
    ''' </summary>
    Public Function accepter_manuellementLot(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        On Error GoTo label_trans
        Dim sMsg As String
        Dim iRetour As Object
        Dim enTransaction As Boolean

        rsListeLot.FindFirst("env_code = " & Format(numLot, "0"))
        If rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU And rsListeLot.Fields("ENV_ACCEPTE").Value = False Then
            sMsg = "Voulez-vous vraiment traiter manuellement le lot N° " & rsListeLot.Fields("ENV_CODE").Value & " ?"
            sMsg = sMsg & vbCrLf & vbCrLf & "Les feuilles de soins constituant ce lot vont rester à l'état 'Refusée' ne pourront plus jamais être retransmises."
            sMsg = sMsg & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
            iRetour = MsgBox(sMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM")
            If iRetour <> MsgBoxResult.Yes Then Return False

            rsListeLot.Edit()
            rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ATRAITERMANUELLEMENT
            rsListeLot.Update()
            sMsg = "Vous devez envoyer à votre caisse un duplicata papier des factures contenues dans ce lot."
            TransGenererErreurTraitement(0, rsListeLot.Fields("ENV_CODE").Value, "Vous avez choisi de traiter ce lot manuellement.", sMsg, System.DBNull.Value, System.DBNull.Value, System.DBNull.Value, "", "", "")
            TransRefuserFSELot((rsListeLot.Fields("ENV_CODE").Value))
            Return True
        End If

        sMsg = "Voulez-vous vraiment accepter manuellement le lot N° " & rsListeLot.Fields("ENV_CODE").Value & " ?"
        sMsg = sMsg & vbCrLf & vbCrLf & "Les feuilles de soins constituant ce lot seront considérées comme acceptées et ne pourront plus jamais être retransmises. "
        sMsg = sMsg & "N'exécutez pas ce traitement sans l'aval de la CAM ou du support technique TransCAM."
        sMsg = sMsg & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
        iRetour = MsgBox(sMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM")
        If iRetour <> MsgBoxResult.Yes Then Return False

        DAODBEngine_definst.BeginTrans()
        enTransaction = True
        marquerARL(rsListeLot, True)
        DAODBEngine_definst.CommitTrans()
        Return True

label_trans:
        If enTransaction Then DAODBEngine_definst.Rollback()
        erreur("")
        Return False
    End Function

    ''' <summary>
    ''' Refuses the lot by hand: lot and FSEs get an ARL, not accepted. The lot can then be deleted, which
    ''' releases its FSEs for a new lot.
    ''' </summary>
    Public Function refuser_manuellementLot(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        On Error GoTo label_trans
        Dim sMsg As String
        Dim iRetour As Object
        Dim enTransaction As Boolean

        rsListeLot.FindFirst("env_code = " & Format(numLot, "0"))
        sMsg = "Voulez-vous vraiment refuser manuellement le lot N° " & rsListeLot.Fields("ENV_CODE").Value & " ?"
        sMsg = sMsg & vbCrLf & vbCrLf & "Les feuilles de soins constituant ce lot seront considérées comme refusées et pourront être retransmises après suppression du lot. "
        sMsg = sMsg & "N'exécutez pas ce traitement sans l'aval de la CAM ou du support technique TransCAM."
        sMsg = sMsg & vbCrLf & vbCrLf & "Etes-vous sûr de vouloir continuer ?"
        iRetour = MsgBox(sMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM")
        If iRetour <> MsgBoxResult.Yes Then Return False

        DAODBEngine_definst.BeginTrans()
        enTransaction = True
        marquerARL(rsListeLot, False)
        DAODBEngine_definst.CommitTrans()
        Return True

label_trans:
        If enTransaction Then DAODBEngine_definst.Rollback()
        erreur("")
        Return False
    End Function

    ''' <summary>
    ''' Prints the manual-handling sheet of the lot. A lot waiting for manual handling can then be closed:
    ''' it becomes handled, its FSEs handled by hand and cancelled, and its recorded errors corrected.
    ''' Returns True only when the lot was closed.
    ''' </summary>
    Public Function traitementManuelLot(ByVal numLot As Integer, ByRef rsListeLot As DAO.Recordset) As Boolean
        On Error GoTo label_trans
        Dim iRetour As Object
        Dim SQL_fse As String
        Dim SQL_erreur As String
        Dim rsFSE As DAO.Recordset
        Dim enTransaction As Boolean

        rsListeLot.FindFirst("env_code = " & Format(numLot, "0"))
        TransImpressionTraitementManuel(0, rsListeLot.Fields("ENV_CODE").Value)
        If rsListeLot.Fields("ENV_ETAT").Value <> EtatLot.ETATLOT_ATRAITERMANUELLEMENT Then Return False

        iRetour = MsgBox("Confirmez-vous que le traitement manuel du lot N° " & rsListeLot.Fields("ENV_CODE").Value & " est terminé ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "TransCAM")
        If iRetour <> MsgBoxResult.Yes Then Return False

        DAODBEngine_definst.BeginTrans()
        enTransaction = True
        rsListeLot.Edit()
        rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_TRAITEMANUELLEMENT
        rsListeLot.Fields("ENV_DATE_T_MANUEL").Value = Now
        rsListeLot.Update()

        SQL_fse = "select * from stockage_DES where (SDES_NO_LOT = " & rsListeLot.Fields("ENV_CODE").Value & ")"
        rsFSE = bdd.OpenRecordset(SQL_fse)
        Do Until rsFSE.EOF
            rsFSE.Edit()
            rsFSE.Fields("SDES_TRAITEMAN").Value = True
            rsFSE.Fields("SDES_ANNULEE").Value = True
            rsFSE.Update()
            rsFSE.MoveNext()
        Loop
        rsFSE.Close()

        SQL_erreur = "UPDATE DISTINCTROW ERREURS_RSP SET ERREURS_RSP.ERSP_CORRIGEE = True, ERREURS_RSP.ERSP_DATE_CORR = '" & Now & "' WHERE (((ERREURS_RSP.ERSP_NO_LOT)='" & rsListeLot.Fields("ENV_CODE").Value & "'));"
        base_envoi.Execute(SQL_erreur)
        DAODBEngine_definst.CommitTrans()
        Return True

label_trans:
        If enTransaction Then DAODBEngine_definst.Rollback()
        erreur("")
        Return False
    End Function

    ''' <summary>
    ''' Gives the current lot of rsListeLot its ARL now, accepted or refused, and the same to each of its
    ''' FSEs. Runs inside the caller's transaction.
    ''' </summary>
    Private Sub marquerARL(ByRef rsListeLot As DAO.Recordset, ByVal accepte As Boolean)
        Dim SQL_envoi As String
        Dim rsEnvoi As DAO.Recordset

        rsListeLot.Edit()
        rsListeLot.Fields("ENV_ETAT").Value = EtatLot.ETATLOT_ARLRECU
        rsListeLot.Fields("ENV_ACCEPTE").Value = accepte
        rsListeLot.Fields("ENV_FSE_MAJ").Value = True
        rsListeLot.Fields("ENV_DATE_ARL").Value = Now
        rsListeLot.Fields("ENV_DATE_RECEPT_ARL").Value = Now
        rsListeLot.Update()

        SQL_envoi = "SELECT DISTINCTROW stockage_DES.SDES_ARL, stockage_DES.SDES_DATE_ARL, stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_NO_LOT " & "From stockage_DES WHERE (((stockage_DES.SDES_NO_LOT)=" & rsListeLot.Fields("ENV_CODE").Value & "));"
        rsEnvoi = base_envoi.OpenRecordset(SQL_envoi)
        Do Until rsEnvoi.EOF
            rsEnvoi.Edit()
            rsEnvoi.Fields("SDES_ARL").Value = True
            rsEnvoi.Fields("SDES_DATE_ARL").Value = Now
            rsEnvoi.Fields("SDES_ACCEPTEE").Value = accepte
            rsEnvoi.Update()
            rsEnvoi.MoveNext()
        Loop
        rsEnvoi.Close()
    End Sub

End Module
