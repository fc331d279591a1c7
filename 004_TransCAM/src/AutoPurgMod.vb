' Runs the retention purges: one call deletes records older than a cut-off date from the bdd and
' base_envoi databases, together with the mailbox files tied to them. PurgeAuto turns a duration
' code into a cut-off date and a type code into a set of Jet SQL deletes. Before each delete,
' CompterEnregistrements counts the rows it will remove. Some types also walk DAO recordsets to
' remove files and dependent rows first, and every run ends with shared orphan cleanups. The
' public counters Purge_EnrDeleted and Purge_FilesDeleted grow across all of these calls, and
' PurgeLog trims the application log by the same duration codes.
Option Compare Text

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.IO


''' <summary>
''' Text comparison mode makes string tests in this module, such as the trailing backslash and
''' leading dot checks, case-insensitive.
''' </summary>
Module AutoPurgMod
    ''' <summary>
    ''' Purge type codes passed as itype to PurgeAuto; PURGEAUTO_DEFAUT and PURGEAUTO_FSE_ACC share
    ''' the value 0, so the default type is the accepted-FSE purge.
    ''' </summary>
    Public Const PURGEAUTO_DEFAUT As Short = 0
    Public Const PURGEAUTO_FSE_ACC As Short = 0
    Public Const PURGEAUTO_FS_IRIS As Short = 1
    Public Const PURGEAUTO_FS_SANSVITALE As Short = 2
    Public Const PURGEAUTO_LOT_ACC As Short = 3
    Public Const PURGEAUTO_FSE_ANN As Short = 4
    Public Const PURGEAUTO_FSE_NON_SIGNEES As Short = 5
    Public Const PURGEAUTO_ARL_NR As Short = 6
    Public Const PURGEAUTO_RSP As Short = 7
    Public Const PURGEAUTO_ERREURS_TRAIT As Short = 8
    Public Const PURGEAUTO_ANR_SERVICE As Short = 9
    Public Const PURGEAUTO_RETOURS_TRAIT As Short = 10
    Public Const PURGEAUTO_RETOURS As Short = 11
    Public Const PURGEAUTO_TIERS As Short = 12
    Public Const PURGEAUTO_ACTES As Short = 13
    ''' <summary>
    ''' Duration codes passed as iduree, numbered separately from the type codes; each maps to a
    ''' fixed offset back from today in PurgeAuto and PurgeLog.
    ''' </summary>
    Public Const PURGEAUTO_DUREE_90j As Short = 0
    Public Const PURGEAUTO_DUREE_6m As Short = 1
    Public Const PURGEAUTO_DUREE_1a As Short = 2
    Public Const PURGEAUTO_DUREE_18m As Short = 3
    Public Const PURGEAUTO_DUREE_2a As Short = 4
    Public Const PURGEAUTO_DUREE_3a As Short = 5
    Public Const PURGEAUTO_DUREE_4a As Short = 6
    Public Const PURGEAUTO_DUREE_5a As Short = 7
    ''' <summary>
    ''' Equals the highest type code, PURGEAUTO_ACTES.
    ''' </summary>
    Public Const PURGEAUTO_MAX As Short = 13
    ''' <summary>
    ''' Holds the purge type requested through AutoPurge.
    ''' </summary>
    Public iAutoPurge As Short
    ''' <summary>
    ''' Running totals of removed rows and removed files. Every purge routine here adds to them and
    ''' nothing in this module resets them, so a caller wanting per-run figures must zero them
    ''' first.
    ''' </summary>
    Public Purge_EnrDeleted, Purge_FilesDeleted As Integer

    ''' <summary>
    ''' Stores the requested type in the public field before the modal AutoPurg dialog opens, and
    ''' returns only when that dialog is closed.
    ''' </summary>
    Public Sub AutoPurge(ByVal i As Short)
        iAutoPurge = i
        AutoPurg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns -1 when every step completes and False (0) when any step raises an error, so callers
    ''' can test the result against True.
    ''' </summary>
    Public Function PurgeAuto(ByVal itype As Short, ByVal iduree As Short) As Short
        ' Suppression automatique des FSE et lots accepté et des ARL n'ayant pas de lot associé.
        ' Fonction de purge automatique
        Dim refdate As Date

        Dim rqo As String

        ' Any runtime error, including one from a counting query, jumps straight to the handler,
        ' so the steps after the failing one are skipped.
        On Error GoTo traiteerreur
        Dim curseuractuel As System.Windows.Forms.Cursor
        curseuractuel = System.Windows.Forms.Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        ' Calcule la date de référence
        Select Case iduree
            Case PURGEAUTO_DUREE_90j
                refdate = DateAdd(DateInterval.Day, -90, Today)
            Case PURGEAUTO_DUREE_6m
                refdate = DateAdd(DateInterval.Month, -6, Today)
            Case PURGEAUTO_DUREE_1a
                refdate = DateAdd(DateInterval.Year, -1, Today)
            Case PURGEAUTO_DUREE_18m
                refdate = DateAdd(DateInterval.Month, -18, Today)
            Case PURGEAUTO_DUREE_2a
                refdate = DateAdd(DateInterval.Year, -2, Today)
            Case PURGEAUTO_DUREE_3a
                refdate = DateAdd(DateInterval.Year, -3, Today)
            Case PURGEAUTO_DUREE_4a
                refdate = DateAdd(DateInterval.Year, -4, Today)
            Case PURGEAUTO_DUREE_5a
                refdate = DateAdd(DateInterval.Year, -5, Today)
        End Select
        Dim refdatetxt As String
        ' Jet reads #...# date literals as month/day/year, so the cut-off is formatted that way
        ' whatever the regional settings are.
        refdatetxt = VB6.Format(refdate, "mm/dd/yyyy")

        ' Each branch counts its rows before running the DELETE, because once the rows are gone
        ' the same criteria would match nothing.
        Select Case itype
            Case PURGEAUTO_FSE_ACC
                ' Removes accepted FSE of type E or G whose ARL date is before the cut-off; the
                ' listed fields only tell Jet which table the DISTINCTROW delete targets.
                rqo = "DELETE DISTINCTROW stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_TYPE_FSE, stockage_DES.SDES_DATE_ARL From stockage_DES " & _
                    "WHERE (((stockage_DES.SDES_ACCEPTEE)=Yes) AND (stockage_DES.SDES_TYPE_FSE='E' or stockage_DES.SDES_TYPE_FSE='G') AND ((stockage_DES.SDES_DATE_ARL)<#" & refdatetxt & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                ' Then removes stockage_FSE rows whose stockage_DES parent no longer exists, found
                ' by the LEFT JOIN leaving SDES_CODE null. Several branches below repeat this same
                ' step.
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                '--------------------------
            Case PURGEAUTO_FSE_ANN
                ' Cancelled FSE are aged on their own FSE date rather than on an ARL date.
                rqo = "DELETE DISTINCTROW stockage_DES.SDES_ANNULEE, stockage_DES.SDES_DATFSE From stockage_DES " & _
                    "WHERE (((stockage_DES.SDES_ANNULEE)=Yes) AND ((stockage_DES.SDES_DATFSE)<#" & refdatetxt & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                '--------------------------
            Case PURGEAUTO_FS_IRIS
                ' Same as the accepted-FSE branch, but only for FSE of type I.
                rqo = "DELETE DISTINCTROW stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_TYPE_FSE, stockage_DES.SDES_DATE_ARL From stockage_DES " & _
                    "WHERE (((stockage_DES.SDES_ACCEPTEE)=Yes) AND ((stockage_DES.SDES_TYPE_FSE)='I') AND ((stockage_DES.SDES_DATE_ARL)<#" & refdatetxt & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                   "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                   "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                '--------------------------
            Case PURGEAUTO_FS_SANSVITALE
                ' Type S rows are removed on FSE date alone, whether or not they were accepted.
                rqo = "DELETE DISTINCTROW stockage_DES.*, stockage_DES.SDES_TYPE_FSE, stockage_DES.SDES_DATFSE From stockage_DES " & _
                    "WHERE (((stockage_DES.SDES_TYPE_FSE)='S') AND ((stockage_DES.SDES_DATFSE)<#" & refdatetxt & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                '--------------------------
            Case PURGEAUTO_LOT_ACC
                ' Closed (state 4), accepted lots with an ARL before the cut-off are read first,
                ' so their FSE and files can be removed before the ENVOI_LOT rows that identify
                ' them are deleted.
                rqo = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER " & _
                    " From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_ETAT)=4) AND ((ENVOI_LOT.ENV_ACCEPTE)=Yes) AND ((ENVOI_LOT.ENV_DATE_RECEPT_ARL)<#" & refdatetxt & "#));"
                Dim rsplot As DAO.Recordset
                rsplot = base_envoi.OpenRecordset(rqo)
                ' For each lot, its FSE rows are removed. The send file goes only if every lot
                ' recorded against the same mailbox path and file name also qualifies, so a file
                ' shared with a newer lot stays on disk.
                Do Until rsplot.EOF
                    ' Destruction des FSE dans la base résultat
                    Delete_FSEduLot(rsplot!ENV_CODE.Value)
                    If Dir(rsplot!ENV_BAL.Value & rsplot!ENV_FICHIER.Value, FileAttribute.Normal) <> "" Then
                        If FichierNeContientQueDesLotsAPurger(rsplot!ENV_BAL.Value, rsplot!ENV_FICHIER.Value, refdate) = True Then
                            Dim rofile As String
                            rofile = rsplot!ENV_BAL.Value & rsplot!ENV_FICHIER.Value
                            ' Attributes are reset to normal first so that a read-only file does
                            ' not make Kill fail.
                            SetFileAttributes(rofile, FILE_ATTRIBUTE_NORMAL)
                            Kill(rsplot!ENV_BAL.Value & rsplot!ENV_FICHIER.Value)
                            Purge_FilesDeleted = Purge_FilesDeleted + 1
                        End If
                    End If
                    rsplot.MoveNext()
                    ' DoEvents keeps the window responsive during long loops, and the wait cursor
                    ' is set again afterwards because processing messages can restore the default
                    ' one.
                    System.Windows.Forms.Application.DoEvents()
                    Cursor.Current = Cursors.WaitCursor
                Loop
                rsplot.Close()
                rsplot = Nothing
                System.Windows.Forms.Application.DoEvents()
                ' The lot rows are deleted only after the loop above has used them to find FSE and
                ' files.
                rqo = "DELETE DISTINCTROW ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_RECEPT_ARL " & _
                    "From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_ETAT)=4) AND ((ENVOI_LOT.ENV_ACCEPTE)=Yes) AND ((ENVOI_LOT.ENV_DATE_RECEPT_ARL)<#" & refdatetxt & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                base_envoi.Execute(rqo)
                '-------------------
                rqo = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_DATE_T_MANUEL, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER " & _
                    "From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_ETAT)=7) AND ((ENVOI_LOT.ENV_DATE_T_MANUEL)<#" & refdatetxt & "#));"
                ' Second pass over lots in state 7, aged by their manual-processing date; it uses
                ' the same rules for FSE and shared files.
                rsplot = base_envoi.OpenRecordset(rqo)
                Do Until rsplot.EOF
                    ' Destruction des FSE dans la base résultat
                    Delete_FSEduLot(rsplot!ENV_CODE.Value)
                    ' Suppression du fichier
                    If Dir(rsplot!ENV_BAL.Value & rsplot!ENV_FICHIER.Value, FileAttribute.Normal) <> "" Then
                        If FichierNeContientQueDesLotsAPurger(rsplot!ENV_BAL.Value, rsplot!ENV_FICHIER.Value, refdate) = True Then
                            Dim rofile As String
                            rofile = rsplot!ENV_BAL.Value & rsplot!ENV_FICHIER.Value
                            SetFileAttributes(rofile, FILE_ATTRIBUTE_NORMAL)
                            Kill(rsplot!ENV_BAL.Value & rsplot!ENV_FICHIER.Value)
                            Purge_FilesDeleted = Purge_FilesDeleted + 1
                        End If
                    End If
                    rsplot.MoveNext()
                Loop
                rsplot.Close()
                rsplot = Nothing
                ' This delete must follow the loop, because FichierNeContientQueDesLotsAPurger
                ' reads the ENVOI_LOT rows of these lots.
                rqo = "DELETE ENVOI_LOT.ENV_CODE " & _
                    "FROM ENVOI_LOT WHERE (((ENVOI_LOT.ENV_ETAT)=7) AND ((ENVOI_LOT.ENV_DATE_T_MANUEL)<#" & refdatetxt & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                base_envoi.Execute(rqo)
                System.Windows.Forms.Application.DoEvents()
                Cursor.Current = Cursors.WaitCursor
                ' With lots deleted, ARL rows left without a lot can go, and then the Out folders
                ' are swept for files that no remaining lot references.
                Delete_ARL_sansLot(refdatetxt)
                SupprimerFichiersOutNonReferences()
                '--------------------------
            Case PURGEAUTO_ARL_NR
                ' Runs only the ARL-without-lot step, using the same cut-off text.
                Delete_ARL_sansLot(refdatetxt)
                '--------------------------
            Case PURGEAUTO_RSP
                ' Delete_RSP has its own error handler, so a failure inside it does not reach this
                ' function's handler.
                Delete_RSP(refdatetxt)
                '--------------------------
            Case PURGEAUTO_ERREURS_TRAIT
                ' Removes RSP errors older than the cut-off, but only those flagged as corrected.
                rqo = "DELETE DISTINCTROW ERREURS_RSP.*, ERREURS_RSP.ERSP_DATE_CORR, ERREURS_RSP.ERSP_CORRIGEE " & _
                    "From ERREURS_RSP WHERE (((ERREURS_RSP.ERSP_DATE_RSP)<#" & refdatetxt & "#) AND ((ERREURS_RSP.ERSP_CORRIGEE)=True));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                base_envoi.Execute(rqo)
                '--------------------------
            Case PURGEAUTO_FSE_NON_SIGNEES
                ' Unsigned FSE are removed on FSE date, then their orphan stockage_FSE rows are
                ' removed.
                rqo = "DELETE DISTINCTROW stockage_DES.SDES_FSE_SIGNEE, stockage_DES.SDES_DATFSE " & _
                    "From stockage_DES WHERE stockage_DES.SDES_FSE_SIGNEE=No AND stockage_DES.SDES_DATFSE<#" & refdatetxt & "#;"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                '--------------------------
            Case PURGEAUTO_ANR_SERVICE
                Dim rsp As DAO.Recordset, rofile As String
                ' Received files whose names start with one of the seven listed prefixes and that
                ' arrived before the cut-off are deleted from disk first; the same criteria then
                ' delete their RECEPTION_ARL rows.
                rqo = "SELECT RECEPTION_ARL.REC_NOM_FICHIER, RECEPTION_ARL.REC_DATE_RECEPT, RECEPTION_ARL.REC_CHEMIN_FICHIER " & _
                    "From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER) Like 'FIC*' Or " & _
                        "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'MES*' Or " & _
                        "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'REM*' Or " & _
                        "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'VIR*' Or " & _
                        "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'ETA*' Or " & _
                        "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'ARP*' Or " & _
                        "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'ETR*') AND " & _
                        "((RECEPTION_ARL.REC_DATE_RECEPT)<#" & refdatetxt & "#));"
                rsp = base_envoi.OpenRecordset(rqo)
                Do Until rsp.EOF
                    ' Dir returns an empty string when the file is absent, so missing files are
                    ' skipped and not counted.
                    If Dir(rsp!REC_CHEMIN_FICHIER.Value, FileAttribute.Normal) <> "" Then
                        rofile = rsp!REC_CHEMIN_FICHIER.Value
                        SetFileAttributes(rofile, FILE_ATTRIBUTE_NORMAL)
                        Kill(rsp!REC_CHEMIN_FICHIER.Value)
                        Purge_FilesDeleted = Purge_FilesDeleted + 1
                    End If
                    rsp.MoveNext()
                    System.Windows.Forms.Application.DoEvents()
                    Cursor.Current = Cursors.WaitCursor
                Loop
                rsp.Close()
                rsp = Nothing
                ' The row count is taken with the same criteria as the file loop, so it covers
                ' rows whose file was already gone.
                rqo = "DELETE RECEPTION_ARL.REC_NOM_FICHIER, RECEPTION_ARL.REC_DATE_RECEPT " & _
                "From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER) Like 'FIC*' Or " & _
                    "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'MES*' Or " & _
                    "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'REM*' Or " & _
                    "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'VIR*' Or " & _
                    "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'ETA*' Or " & _
                    "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'ARP*' Or " & _
                    "(RECEPTION_ARL.REC_NOM_FICHIER) Like 'ETR*') AND " & _
                    "((RECEPTION_ARL.REC_DATE_RECEPT)<#" & refdatetxt & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                '--------------------------
            Case PURGEAUTO_RETOURS_TRAIT
                ' Removes only payment returns marked T; the next branch removes all returns older
                ' than the cut-off, whatever their flag.
                rqo = "DELETE * FROM retourpaiements WHERE (RETOURTRAITE='T' AND datecreation<#" & refdatetxt & "#);"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
            Case PURGEAUTO_RETOURS
                rqo = "DELETE * FROM retourpaiements WHERE (datecreation<#" & refdatetxt & "#);"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
            ' Third-party payments are aged on datefds and acts on datefse.
            Case PURGEAUTO_TIERS
                rqo = "DELETE * FROM paiements WHERE (datefds<#" & refdatetxt & "#);"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
            Case PURGEAUTO_ACTES
                rqo = "DELETE * FROM actes WHERE (datefse<#" & refdatetxt & "#);"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
            ' An unknown type only shows a message, and the shared cleanups below still run and
            ' the function still returns -1.
            Case Else
                MsgBox("Type de purge non implémentée...", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "TransCAM")
        End Select
        '------------ PURGE DES ENREGISTREMENTS D'INFORMATION DE TRAITEMENT DES FICHIERS (RECEPTION_ARL) SANS FICHIER
        Delete_ReceptionARL_sansFichiers()
        ' SUPPRESSION DES INFORMATION DES ARL NON ASSOCIEES à DES LOTS
        Delete_ReceptionARL_sansARL()
        ' Every purge ends by removing RECEPTION_ARL rows whose file is missing and ARL receptions
        ' with no ARL, then stockage_STS rows whose stockage_DES parent has been deleted.
        rqo = "DELETE DISTINCTROW stockage_STS.*, stockage_DES.SDES_CODE " & _
                "FROM stockage_STS LEFT JOIN stockage_DES ON stockage_STS.SSTS_CODE_STOCK = stockage_DES.SDES_CODE " & _
                "WHERE (((stockage_DES.SDES_CODE) Is Null));"
        Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
        bdd.Execute(rqo)
        Cursor.Current = curseuractuel
        ' -1 is the numeric value of True, as opposed to the False (0) returned by the handler.
        Return -1
' Shows the error and logs it with a warning against further transmission. It also restores the
' cursor that was active on entry before returning False.
traiteerreur:
        Cursor.Current = Cursors.Default
        MsgBox("Erreur " & Err.Number & " pendant la purge : " & ErrorToString() & vbCrLf & vbCrLf & "Il est très fortement déconseillé de continuer à télétransmettre avant d'avoir résolu ce problème et relancé une purge sans obtenir d'erreur.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "TransCAM")
        Log("Erreur " & Err.Number & " pendant la purge : " & ErrorToString() & ". Il est très fortement déconseillé de continuer à télétransmettre avant d'avoir résolu ce problème et relancé une purge sans obtenir d'erreur.")
        Cursor.Current = curseuractuel
        Return False
    End Function

    ''' <summary>
    ''' Marks every reception row whose file no longer exists and then deletes all marked rows in
    ''' one statement. This two-step form avoids deleting rows from the recordset while walking it.
    ''' </summary>
    Public Sub Delete_ReceptionARL_sansFichiers()
        ' Purge des enregistrements de reception_arl dont le fichier est manquant
        On Error GoTo traiteerreur
        Dim recepar As DAO.Recordset
        ' Opens every reception row, with no date limit.
        recepar = base_envoi.OpenRecordset("select * from reception_arl")
        Do Until recepar.EOF
            ' Suppression du fichier
            If Dir(recepar!rec_chemin_fichier.Value, FileAttribute.Normal) = "" Then
                ' The marker is written to both the path and the name, and the final delete
                ' matches on the name.
                recepar.Edit()
                recepar!rec_chemin_fichier.Value = "#SUPPRIME#"
                recepar!rec_nom_fichier.Value = "#SUPPRIME#"
                recepar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                Purge_EnrDeleted += 1
            End If
            recepar.MoveNext()
        Loop
        recepar.Close()
        recepar = Nothing
        ' Also removes rows that carried the marker before this call, for example from a run
        ' stopped midway.
        base_envoi.Execute("DELETE DISTINCTROW RECEPTION_ARL.REC_NOM_FICHIER From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER)='#SUPPRIME#'));")
        Exit Sub
' Any error simply ends the routine, leaving any rows already marked for a later run to delete.
traiteerreur:
    End Sub

    ''' <summary>
    ''' Same as Delete_ReceptionARL_sansFichiers, limited to rows whose rec_codebal equals
    ''' identprat.
    ''' </summary>
    Public Sub Delete_ReceptionARL_sansFichiers_parpraticien(ByVal identprat)
        ' Purge des enregistrements de reception_arl dont le fichier est manquant
        On Error GoTo traiteerreur
        Dim recepar As DAO.Recordset
        ' Appending an empty string turns a Nothing argument into an empty string, and doubling
        ' single quotes keeps the value inside its SQL literal.
        recepar = base_envoi.OpenRecordset("select * from reception_arl where rec_codebal='" & Replace(identprat & "", "'", "''") & "'")
        Do Until recepar.EOF
            ' Suppression du fichier
            If Dir(recepar!rec_chemin_fichier.Value, FileAttribute.Normal) = "" Then
                recepar.Edit()
                recepar!rec_chemin_fichier.Value = "#SUPPRIME#"
                recepar!rec_nom_fichier.Value = "#SUPPRIME#"
                recepar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                Purge_EnrDeleted += 1
            End If
            recepar.MoveNext()
        Loop
        recepar.Close()
        recepar = Nothing
        base_envoi.Execute("DELETE DISTINCTROW RECEPTION_ARL.REC_NOM_FICHIER From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER)='#SUPPRIME#'));")
        Exit Sub
traiteerreur:
    End Sub

    ''' <summary>
    ''' Receptions of files named ARL* that no ARL row refers to are removed, together with their
    ''' file and the matching ETA file.
    ''' </summary>
    Public Sub Delete_ReceptionARL_sansARL()
        ' Si une réception arl n'a pas de lot associée on la purge
        On Error GoTo traiteerreur
        Dim recepar As DAO.Recordset, rofile As String
        ' The LEFT JOIN returns reception rows with no linked ARL as a null ARL_CODE; this query
        ' has no date limit.
        recepar = base_envoi.OpenRecordset("SELECT DISTINCTROW RECEPTION_ARL.*, ARL.ARL_CODE " & _
                "FROM RECEPTION_ARL LEFT JOIN ARL ON RECEPTION_ARL.REC_CODE = ARL.ARL_CODE_RECEPTION " & _
                "WHERE ARL.ARL_CODE Is Null AND RECEPTION_ARL.REC_NOM_FICHIER Like 'ARL*'")
        Do Until recepar.EOF
            ' Suppression du fichier
            If Dir(recepar!REC_CHEMIN_FICHIER.Value, FileAttribute.Normal) <> "" Then
                rofile = recepar!REC_CHEMIN_FICHIER.Value
                SetFileAttributes(rofile, FILE_ATTRIBUTE_NORMAL)
                Kill(recepar!REC_CHEMIN_FICHIER.Value)
                Purge_FilesDeleted = Purge_FilesDeleted + 1
            End If
            'Fichier ETA
            Dim rofile2 As String
            ' The companion ETA path is built by replacing the three characters before the last
            ' five: a path ending in ARL12345 gives one ending in ETA12345. A path shorter than
            ' eight characters raises an error, which ends the routine.
            rofile2 = Left(recepar!REC_CHEMIN_FICHIER.Value, Len(recepar!REC_CHEMIN_FICHIER.Value) - 8) & "ETA" & Right(recepar!REC_CHEMIN_FICHIER.Value, 5)
            If Dir(rofile2, FileAttribute.Normal) <> "" Then
                SetFileAttributes(rofile2, FILE_ATTRIBUTE_NORMAL)
                Kill(rofile2)
                Purge_FilesDeleted = Purge_FilesDeleted + 1
            End If
            ' Inscription dans la base
            recepar.Edit()
            ' Rows are marked whether or not either file existed, so every selected reception is
            ' removed by the final delete.
            recepar!REC_CHEMIN_FICHIER.Value = "#SUPPRIME#"
            recepar!REC_NOM_FICHIER.Value = "#SUPPRIME#"
            recepar.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            Purge_EnrDeleted = Purge_EnrDeleted + 1
            recepar.MoveNext()
        Loop
        recepar.Close()
        recepar = Nothing
        base_envoi.Execute("DELETE DISTINCTROW RECEPTION_ARL.REC_NOM_FICHIER From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER)='#SUPPRIME#'));")
        Exit Sub
traiteerreur:
    End Sub

    ''' <summary>
    ''' ARL rows that no lot points to are removed if they were received before datesuppr or have no
    ''' reception row. datesuppr must already be month/day/yyyy text for the Jet date literal.
    ''' </summary>
    Public Sub Delete_ARL_sansLot(ByVal datesuppr As String)
        ' Purge des informations de prise en charge des ARL des lots supprimés
        Dim rsp As DAO.Recordset
        On Error GoTo traiteerreur
        ' Both joins start from ARL, so a null ENV_CODE means no lot holds this ARL code, and a
        ' null reception date means no matching RECEPTION_ARL row.
        rsp = base_envoi.OpenRecordset("SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_ARL_NO_LOT, " _
                & "ENVOI_LOT.ENV_NOM_PRAT, ARL.ARL_TYPE_CODE_TRAIT, ARL.ARL_CODE_TRAIT, ARL.ARL_LIBELLE_TRAIT, " _
                & "RECEPTION_ARL.REC_CHEMIN_FICHIER, RECEPTION_ARL.REC_NOM_FICHIER, RECEPTION_ARL.REC_DATE_RECEPT " _
                & "FROM (ARL LEFT JOIN ENVOI_LOT ON ARL.ARL_CODE = ENVOI_LOT.ENV_CODE_ARL) LEFT JOIN RECEPTION_ARL ON ARL.ARL_CODE_RECEPTION = RECEPTION_ARL.REC_CODE " _
                & "WHERE (((ENVOI_LOT.ENV_CODE) Is Null) AND (RECEPTION_ARL.REC_DATE_RECEPT < #" & datesuppr & "# OR RECEPTION_ARL.REC_DATE_RECEPT IS NULL));")
        ' From here on, errors are skipped statement by statement, so a row that cannot be edited
        ' stays unmarked and survives the final delete.
        On Error Resume Next
        Do Until rsp.EOF
            rsp.Edit()
            rsp!ARL_CODE_TRAIT.Value = "#SUPPRIME#"
            rsp.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            Purge_EnrDeleted = Purge_EnrDeleted + 1
            rsp.MoveNext()
        Loop
        rsp.Close()
        rsp = Nothing
        ' The ARL rows are removed through the marker written to ARL_CODE_TRAIT.
        base_envoi.Execute("DELETE From ARL WHERE ARL_CODE_TRAIT='#SUPPRIME#'")
        Exit Sub
traiteerreur:
    End Sub

    ''' <summary>
    ''' RSP receptions received before datesuppr are removed together with their file and a
    ''' companion ETR file, using the same mark-then-delete pattern as the ARL routines.
    ''' </summary>
    Public Sub Delete_RSP(ByVal datesuppr As String)
        ' Purge des RSP reçus avant la date indiquée et de leurs fichiers
        Dim rsp As DAO.Recordset, rofile As String
        On Error GoTo traiteerreur
        rsp = base_envoi.OpenRecordset("SELECT DISTINCTROW RECEPTION_ARL.* From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER) Like 'RSP*') AND ((RECEPTION_ARL.REC_DATE_RECEPT)<#" _
                & datesuppr & "#));")
        Do Until rsp.EOF
            ' Suppression du fichier
            If Dir(rsp!REC_CHEMIN_FICHIER.Value, FileAttribute.Normal) <> "" Then
                rofile = rsp!REC_CHEMIN_FICHIER.Value
                SetFileAttributes(rofile, FILE_ATTRIBUTE_NORMAL)
                Kill(rsp!REC_CHEMIN_FICHIER.Value)
                Purge_FilesDeleted = Purge_FilesDeleted + 1
            End If
            Dim rofile2 As String
            ' Same path rewrite as for ETA files, but with ETR as the three replaced characters.
            rofile2 = Left(rsp!REC_CHEMIN_FICHIER.Value, Len(rsp!REC_CHEMIN_FICHIER.Value) - 8) & "ETR" & Right(rsp!REC_CHEMIN_FICHIER.Value, 5)
            If Dir(rofile2, FileAttribute.Normal) <> "" Then
                SetFileAttributes(rofile2, FILE_ATTRIBUTE_NORMAL)
                Kill(rofile2)
                Purge_FilesDeleted = Purge_FilesDeleted + 1
            End If
            ' Inscription dans la base
            rsp.Edit()
            rsp!REC_CHEMIN_FICHIER.Value = "#SUPPRIME#"
            rsp!REC_NOM_FICHIER.Value = "#SUPPRIME#"
            rsp.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            Purge_EnrDeleted = Purge_EnrDeleted + 1
            rsp.MoveNext()
        Loop
        rsp.Close()
        rsp = Nothing
        base_envoi.Execute("DELETE DISTINCTROW RECEPTION_ARL.REC_NOM_FICHIER From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER)='#SUPPRIME#'));")
        Exit Sub
traiteerreur:
        ' Once the recordset is open, Resume Next continues after any failing statement, so a
        ' missing or locked file does not stop the loop, and the row is still marked and removed.
        If rsp Is Nothing Then Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Counts the rows a DELETE statement would affect by running it as a SELECT on base_envoi and
    ''' returning the record count. It has no error handler, so a failing query raises in the
    ''' caller.
    ''' </summary>
    Public Function CompterEnregistrements(ByVal rqo As String) As Integer
        Dim rqosel As String
        Dim rsp As DAO.Recordset
        rqosel = ""
        ' Only text beginning with DELETE is rewritten, by swapping those six characters: "DELETE
        ' * FROM actes WHERE ..." becomes "SELECT * FROM actes WHERE ...".
        If Left(UCase(rqo), 6) = "DELETE" Then
            rqosel = "SELECT" & Right(rqo, Len(rqo) - 6)
        End If

        ' For any other text, rqosel stays an empty string and is passed to OpenRecordset as it
        ' is.
        rsp = base_envoi.OpenRecordset(rqosel)
        If rsp.EOF = False Then
            ' A DAO RecordCount only reflects the rows visited so far, so moving to the last row
            ' makes it the full total. An empty result skips this and returns 0.
            rsp.MoveLast()
            CompterEnregistrements = rsp.RecordCount
        Else
            CompterEnregistrements = 0
        End If
        rsp.Close()
        rsp = Nothing
    End Function

    ''' <summary>
    ''' Deletes every stockage_DES row of lot NoLot in bdd, then the stockage_FSE rows left without
    ''' a parent. Both counts are added to Purge_EnrDeleted.
    ''' </summary>
    Public Sub Delete_FSEduLot(ByVal NoLot As Integer)
        Dim rqo As String
        ' PARTIE ENREGISTREMENTS DE LA BASE RESULTAT
        ' Destruction des FSE dans la base résultat indissociable des lots et des arl
        rqo = "DELETE DISTINCTROW stockage_DES.SDES_NO_LOT From stockage_DES WHERE (((stockage_DES.SDES_NO_LOT)=" _
            & NoLot & "));"
        ' NoLot is numeric, so it is concatenated into the SQL without quotes.
        Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
        bdd.Execute(rqo)
        ' Supression des enregistrements de stockage_fse non associés qui ne serviraient plus à rien
        rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
            "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
            "WHERE (((stockage_DES.SDES_CODE) Is Null));"
        Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
        bdd.Execute(rqo)
    End Sub

    ''' <summary>
    ''' Returns True only if every ENVOI_LOT row sharing the mailbox path bal and file name fic is
    ''' itself old enough to purge. If no row matches, the loop never runs and the result is True.
    ''' </summary>
    Public Function FichierNeContientQueDesLotsAPurger(ByVal bal As String, ByVal fic As String, ByVal refdate As Object) As Boolean
        Dim rqo As String = ""
        Dim refdatetxt As Date
        Dim rs As DAO.Recordset

        ' refdate arrives as Object and is converted to Date here, so it must hold a date value.
        refdatetxt = refdate
        ' Quotes in the path and file name are doubled so that they stay inside the SQL string
        ' literals.
        rqo = "SELECT ENV_ETAT, ENV_ACCEPTE, ENV_DATE_RECEPT_ARL, ENV_DATE_T_MANUEL From ENVOI_LOT WHERE "
        rqo = rqo & "(ENVOI_LOT.ENV_BAL = '" & Replace(bal, "'", "''") & "' and ENVOI_LOT.ENV_FICHIER = '" & Replace(fic, "'", "''") & "')"
        rs = base_envoi.OpenRecordset(rqo)
        ' The first row that fails a test closes the recordset and returns False at once. Rows
        ' that pass fall through the empty Then branches to MoveNext.
        Do Until rs.EOF
            Select Case rs.Fields("ENV_ETAT").Value
                ' A closed lot passes only if it is accepted and has an ARL reception date before
                ' refdate; a null date fails.
                Case 4  ' Lot clos. ENV_ACCEPTE et lot traité
                    If NullDonneVide(rs("ENV_DATE_RECEPT_ARL")) = "" Then rs.Close() : Return False
                    If rs("ENV_ACCEPTE").Value = True And rs("ENV_DATE_RECEPT_ARL").Value < refdatetxt Then
                    Else
                        rs.Close()
                        Return False
                    End If
                ' A lot in state 7 passes only if it has a manual-processing date before refdate.
                Case 7
                    If NullDonneVide(rs("ENV_DATE_T_MANUEL")) = "" Then rs.Close() : Return False
                    If rs("ENV_DATE_T_MANUEL").Value < refdatetxt Then
                    Else
                        rs.Close()
                        Return False
                    End If
                Case Else ' Lot non traité ou n'est pas accepté

                    ' A lot in any other state keeps the file.
                    rs.Close()
                    Return False
            End Select
            rs.MoveNext()
        Loop
        rs.Close()

        ' Reached only when every row passed.
        Return True
    End Function

    ''' <summary>
    ''' Removes every file in a mailbox's Out folder that no ENVOI_LOT row records by full folder
    ''' path and file name.
    ''' </summary>
    Public Sub SupprimerFichiersOutNonReferences()
        ' PURGE DES FICHIERS INUTILES DANS LE DOSSIER OUT
        Dim balin, rocdbal, rofic, rosearch, alldir() As String
        Dim alllen, i As Integer
        Dim nbdir As Short
        Dim rs As DAO.Recordset
        Dim temp As New VB6.FixedLengthString(255)

        balin = ""
        rocdbal = ""
        rosearch = ""
        alldir = Nothing
        rofic = ""
        temp.Value = ""
        ' GetPrivateProfileString returns the number of characters copied, so Left with that
        ' length drops the rest of the fixed 255-character buffer.
        alllen = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", temp.Value, 255, tcecini)
        ' A trailing backslash is ensured because folder and file names are joined to this path by
        ' plain concatenation.
        balin = Trim(Left(temp.Value, alllen))               ' Directory for files
        If Right(balin, 1) <> "\" Then
            balin &= "\"
        End If
        ' Boucle pour passer en revue tous les dossiers de la BAL manuelle
        temp.Value = ""
        ' The Out subfolder name, relative to each mailbox folder, defaults to Out\.
        alllen = GetPrivateProfileString("outbox", "balinpath", "Out\", temp.Value, 255, tcecini)
        rofic = Trim(Left(temp.Value, alllen))               ' Directory for files
        If Right(rofic, 1) <> "\" Then
            rofic &= "\"
        End If

        ' Récupération des dossiers
        nbdir = 0
        ' Dir with no arguments continues only the most recent search, so all mailbox folder names
        ' are collected first and each Out folder is listed afterwards.
        rocdbal = Dir(balin & "*.*", FileAttribute.Directory)

        ' Entries starting with a dot are skipped, which excludes the current and parent folder
        ' entries.
        While Len(rocdbal) > 0
            If Left(rocdbal, 1) <> "." Then
                nbdir = nbdir + 1
                ' The array is used from index 1 upward; index 0 is never filled.
                ReDim Preserve alldir(nbdir)
                alldir(nbdir) = rocdbal
            End If
            rocdbal = Dir()       ' Next node.
        End While
        ' Dir with the Directory attribute also returns plain files. Any entry without an Out
        ' subfolder, files included, is blanked here and skipped in the sweep.
        For i = 1 To nbdir
            ' TEST POUR VERIFIER LA PRESENCE DU REPERTOIRE OUT
            If Dir(balin & alldir(i) & "\" & rofic, FileAttribute.Directory) = "" Then
                ' Le répertoire OUT n'existe pas.
                ' Il se peut que le répertoire soit une BAL locale auquel cas on netraitera que la bal locale
                alldir(i) = ""
            End If
        Next i
        ' All lots are loaded once, and each file is then looked up in this recordset with
        ' FindFirst instead of a new query per file.
        rs = base_envoi.OpenRecordset("select env_code, env_bal, env_fichier from envoi_lot")

        For i = 1 To nbdir ' Balayage des dossiers des Bal utilisées
            If Len(alldir(i)) > 0 Then
                ' Kill does not start a new Dir search, so Dir() below keeps listing this folder
                ' after a deletion.
                rosearch = Dir(balin & alldir(i) & "\" & rofic & "*.*", FileAttribute.Normal)
                While Len(rosearch) > 0
                    ' Chercher un enregistrement correspondant
                    rs.FindFirst("env_bal = '" & Replace(balin & alldir(i) & "\" & rofic, "'", "''") & "' and env_fichier = '" & Replace(rosearch, "'", "''") & "'")
                    ' A file with no matching lot row counts as a ghost and is deleted after its
                    ' attributes are reset.
                    If rs.NoMatch = True Then
                        ' Fichier fantome
                        SetFileAttributes(balin & alldir(i) & "\" & rofic & rosearch, FILE_ATTRIBUTE_NORMAL)
                        Kill(balin & alldir(i) & "\" & rofic & rosearch)
                        Purge_FilesDeleted = Purge_FilesDeleted + 1
                    End If
                    rosearch = Dir()
                End While
            End If
        Next i
        rs.Close()
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites TransCAM.log from a copy, dropping lines dated on or before the cut-off for iduree,
    ''' and keeps the previous content in TransCAM.log.old.
    ''' </summary>
    Public Sub PurgeLog(ByVal iduree As Short)
        Dim ligne As String
        Dim chemin, nomFic, refdatetxt, ligne2 As String
        Dim refdate As Date
        On Error GoTo traiteerreur
        ' Calcule la date de référence
        Select Case iduree
            Case PURGEAUTO_DUREE_90j
                refdate = DateAdd(DateInterval.Day, -90, Today)
            Case PURGEAUTO_DUREE_6m
                refdate = DateAdd(DateInterval.Month, -6, Today)
            Case PURGEAUTO_DUREE_1a
                refdate = DateAdd(DateInterval.Year, -1, Today)
            Case PURGEAUTO_DUREE_18m
                refdate = DateAdd(DateInterval.Month, -18, Today)
            Case PURGEAUTO_DUREE_2a
                refdate = DateAdd(DateInterval.Year, -2, Today)
            Case PURGEAUTO_DUREE_3a
                refdate = DateAdd(DateInterval.Year, -3, Today)
            Case PURGEAUTO_DUREE_4a
                refdate = DateAdd(DateInterval.Year, -4, Today)
            Case PURGEAUTO_DUREE_5a
                refdate = DateAdd(DateInterval.Year, -5, Today)
        End Select
        ' The text form is not used below; the comparison uses the Date value.
        refdatetxt = VB6.Format(refdate, "mm/dd/yyyy")
        chemin = My.Application.Info.DirectoryPath
        If Right(chemin, 1) <> "\" Then
            chemin = chemin & "\"
        End If

        ' The copy is read back while the original is overwritten, so the .old file always holds
        ' the full log as it was before this call.
        FileCopy(chemin & "TransCAM.log", chemin & "TransCAM.log.old")
        nomFic = chemin & "TransCAM.log.old"
        ligne2 = chemin & "TransCAM.log"
        ' Open log in input mode
        FileOpen(1, nomFic, OpenMode.Input)
        ' Open log in output mode
        FileOpen(2, ligne2, OpenMode.Output)
        ' File numbers 1 and 2 are fixed, so they must not already be open elsewhere when this
        ' runs.
        Do Until EOF(1)
            ligne = LineInput(1)
            ' Only lines whose first ten characters parse as a date, under the current culture,
            ' can be dropped. Continuation lines and undated lines are always copied.
            If IsDate(Left(ligne, 10)) Then
                If CDate(Left(ligne, 10)) > refdate Then
                    PrintLine(2, ligne)
                Else
                    'Pas à copier.
                End If
            Else
                PrintLine(2, ligne)
            End If
        Loop
        ' Close the file.
        FileClose(1)
        FileClose(2)
        Exit Sub
' Any error, such as a missing log file, ends the routine without a message.
traiteerreur:
    End Sub
End Module
