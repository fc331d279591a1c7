' Deletes aged records from two DAO databases, bdd and base_envoi, along with the files those
' records point to, and trims the application's log file by age. PurgeAuto turns the chosen age
' into a cutoff date and runs the delete statements for one purge category. It counts each target
' set with CompterEnregistrements before executing the delete, then runs shared cleanups for
' reception rows without files or ARL rows and for orphaned stockage_STS rows. Most helpers mark
' rows with "#SUPPRIME#" while walking a recordset, then remove every marked row with one DELETE.
' The module-level counters Purge_EnrDeleted and Purge_FilesDeleted are shared by all helpers. A
' Forms timer reports them once per second, either through the library interface or through the
' form held in purgeFrm.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Module AutoPurgMod
	
	''' <summary>
	''' Running count of database rows deleted or marked for deletion; every helper adds to it and
	''' nothing in this module resets it, so it keeps growing across calls until some caller sets it
	''' back.
	''' </summary>
	Public Purge_EnrDeleted As Integer
	''' <summary>
	''' Running count of files removed with Kill, incremented once per deleted file by PurgeAuto and
	''' the helpers; it has the same lifetime as Purge_EnrDeleted.
	''' </summary>
	Public Purge_FilesDeleted As Integer

	''' <summary>
	''' Its Tick runs on the UI thread only when messages are pumped, which during a purge happens
	''' in the Application.DoEvents calls inside the loops; PurgeAuto starts it and stops it on both
	''' of its exits.
	''' </summary>
	Private WithEvents timer_maj_purge As New System.Windows.Forms.Timer
	''' <summary>
	''' Copied from PurgeAuto's arguments so that Timer1_Tick can report which purge type and age
	''' are running.
	''' </summary>
	Private typePurgeEnCours As PURGEAUTO_TYPE
	Private dureePurgeEnCours As PURGEAUTO_DUREE
	''' <summary>
	''' Fallback target for progress when the library interface reports that it could not signal;
	''' while it is Nothing, no progress is shown in that case.
	''' </summary>
	Public purgeFrm As AutoPurg = Nothing

    ''' <summary>
    ''' Only reads the counters and the current type and age, so it can fire between any two steps
    ''' of the purge without changing them.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timer_maj_purge.Tick
        ' le timer n'est maintenu que pour maintenir une activité dans un thread.
        ' cela évite qu'il y ait plantage dans la purge : avec sleep, les objets DAO "se sentent seul" et disparaissent...

        ' pour signaler l'avancement nous vérifions si on est dans le cas d'une application avec IHM (librairie) ou sans IHM (serveur FSE). 
        ' Dans le deuxième cas, la fonction interface_librairie.signalerAvancementPurge retourne false donc nous sommes obligés d'aller ici chercher l'objet frm. 
        ' Cela nécessitait de maintenir une variable purgeFrm référençant l'instance de ce formulaire.
        If (Not structures_publiques_librairie.interface_librairie.signalerAvancementPurge(typePurgeEnCours, dureePurgeEnCours, Purge_EnrDeleted, Purge_FilesDeleted)) Then
            If (Not purgeFrm Is Nothing) Then
                purgeFrm.signalerAvancementPurge(typePurgeEnCours, dureePurgeEnCours, Purge_EnrDeleted, Purge_FilesDeleted)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns -1 when it reaches the end and 0 (False converted to Short) when an error reaches
    ''' gesterr. The type chooses the delete statements and the age chooses the cutoff, and the
    ''' shared cleanups after the Select run for every type that completes, an unknown one included.
    ''' </summary>
    Public Function PurgeAuto(ByVal itype As PURGEAUTO_TYPE, ByVal iduree As PURGEAUTO_DUREE) As Short
        Dim vstab As System.Windows.Forms.Cursor
        Dim rqo As String
        Dim datesuppr As String
        Dim refdate As Date
        ' Starts as Nothing so that gesterr can tell whether a lot recordset is still open and
        ' needs closing.
        Dim rslot As DAO.Recordset = Nothing

        ' attendant un peu avant d'afficher le message.
        timer_maj_purge.Interval = 1000
        ' With an interval of 1000 ms, the first progress report comes at least one second in, and
        ' only once a DoEvents call lets the Tick through.
        timer_maj_purge.Start()

        typePurgeEnCours = itype
        dureePurgeEnCours = iduree

        ' From here on, any error not handled inside a called helper jumps to gesterr, which
        ' reports it and returns 0.
        On Error GoTo gesterr
        ' The caller's cursor is saved here and put back on both exits.
        vstab = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The cutoff is today minus the chosen age, and an iduree outside these eight cases leaves
        ' refdate at the default Date value. Month and year steps clamp to the end of the month,
        ' e.g. six months back from day 31 lands on day 30 when the target month has 30 days.
        Select Case iduree
            Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_90j
                refdate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -90, DateAndTime.Today)
            Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_6m
                refdate = DateAdd(DateInterval.Month, -6, Today)
            Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_1a
                refdate = DateAdd(DateInterval.Year, -1, Today)
            Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_18m
                refdate = DateAdd(DateInterval.Month, -18, Today)
            Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_2a
                refdate = DateAdd(DateInterval.Year, -2, Today)
            Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_3a
                refdate = DateAdd(DateInterval.Year, -3, Today)
            Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_4a
                refdate = DateAdd(DateInterval.Year, -4, Today)
            Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_5a
                refdate = DateAdd(DateInterval.Year, -5, Today)
        End Select
        ' Jet date literals between # signs are read month first, so the cutoff is written
        ' mm/dd/yyyy whatever the machine's locale; e.g. day 7 of month 11 becomes 11/07/ followed
        ' by the year. Every filter compares with a strict <, so rows dated on the cutoff day
        ' itself are kept.
        datesuppr = VB6.Format(refdate, "mm/dd/yyyy")
        Select Case itype

                '********************************************************
                '                               PURGE DES FSE 
                '             modifié suite au problème de lenteur 
                '                     effectué le 14/09/2005
                '********************************************************

            Case PURGEAUTO_TYPE.PURGEAUTO_FSE_ACC   'FSE et lots envoyés acceptés et de + "moisreference" mois
                'FSE relatives à un lot de fichiers acceptés + plus vieilles que "moisreference"

                rqo = "DELETE DISTINCTROW stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_TYPE_FSE, stockage_DES.SDES_DATE_ARL From stockage_DES " & _
                    "WHERE (((stockage_DES.SDES_ACCEPTEE)=Yes) AND (stockage_DES.SDES_TYPE_FSE='E' or stockage_DES.SDES_TYPE_FSE='G') AND ((stockage_DES.SDES_DATE_ARL)<#" & datesuppr & "#));"
                ' Each count is taken before its Execute, while the rows still exist;
                ' CompterEnregistrements rebuilds the DELETE as a SELECT over the same FROM and
                ' WHERE.
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

                'suppression des FSE n'existant plus 
                'correction de la requete...
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                ' This sweep must follow the stockage_DES delete. The LEFT JOIN with SDES_CODE Is
                ' Null keeps only stockage_FSE rows whose SFSE_CODE_STOCK no longer matches a
                ' stockage_DES row, and stockage_FSE.* names the table the rows are removed from.
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

            ' Same two-step shape as the accepted case: stockage_DES rows go by their own filter,
            ' then parentless stockage_FSE rows are swept. Here the filter is SDES_ANNULEE with
            ' the FSE date SDES_DATFSE instead of the ARL date.
            Case PURGEAUTO_TYPE.PURGEAUTO_FSE_ANN   'FSE annulée et de + "moisreferrence" mois
                'suppression de la condition sur l'état ACCEPTEE. la fiche peut être non accepté mais NON annulée dans le cas notamment d'une mise en signature 
                rqo = "DELETE DISTINCTROW stockage_DES.SDES_ANNULEE, stockage_DES.SDES_DATFSE " & _
                    "From stockage_DES WHERE (((stockage_DES.SDES_ANNULEE)=Yes) AND ((stockage_DES.SDES_DATFSE)<#" & datesuppr & "#));"

                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)


            ' Only SDES_TYPE_FSE 'I' is matched here, while the accepted-FSE case takes 'E' and
            ' 'G'; both test SDES_ACCEPTEE and SDES_DATE_ARL.
            Case PURGEAUTO_TYPE.PURGEAUTO_FS_IRIS  'FSE Iris Accepte et + vieille que "moisreference mois"
                rqo = "DELETE DISTINCTROW stockage_DES.SDES_ACCEPTEE, stockage_DES.SDES_TYPE_FSE, stockage_DES.SDES_DATE_ARL " & _
                    "From stockage_DES WHERE (((stockage_DES.SDES_ACCEPTEE)=Yes) AND ((stockage_DES.SDES_TYPE_FSE)='I') AND ((stockage_DES.SDES_DATE_ARL)<#" & datesuppr & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                ''suppression des FSE n'existant plus 
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

            ' Unlike the other FSE cases, there is no acceptance or cancellation test: every 'S'
            ' row whose SDES_DATFSE is before the cutoff is removed.
            Case PURGEAUTO_TYPE.PURGEAUTO_FS_SANSVITALE  'FSE sans vitale et + vieilles que "moisreference" mois
                rqo = "DELETE DISTINCTROW stockage_DES.*, stockage_DES.SDES_TYPE_FSE, stockage_DES.SDES_DATFSE " & _
                    "From stockage_DES WHERE (((stockage_DES.SDES_TYPE_FSE)='S') AND ((stockage_DES.SDES_DATFSE)<#" & datesuppr & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

                'suppression des FSE n'existant plus 
                'CHANGEMENT STOCK FSE
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

                '********************************************************
                '                               PURGE DES LOTS ENVOYES
                '            modifié suite au problème de lenteur 
                '                     effectué le 14/09/2005
                '********************************************************

            Case PURGEAUTO_TYPE.PURGEAUTO_LOT_ACC   'Lots envoyés acceptés et + vieux que "moisreference" mois
                ' recupération des fichiers des lots acceptés
                Dim rqolot As String
                ' The later DELETE on ENVOI_LOT uses the same WHERE, so the lots walked here are
                ' exactly the rows removed after the loop. The files are handled while the rows
                ' still exist, because FichierNeContientQueDesLotsAPurger looks up every lot that
                ' shares a file.
                rqolot = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER " & _
                    " From ENVOI_LOT" & _
                    " WHERE (((ENVOI_LOT.ENV_ETAT)=4) AND ((ENVOI_LOT.ENV_ACCEPTE)=Yes) AND ((ENVOI_LOT.ENV_DATE_RECEPT_ARL)<#" & datesuppr & "#));"
                rslot = base_envoi.OpenRecordset(rqolot)
                ' For each lot, Delete_FSEduLot removes its stockage_DES rows and the orphaned
                ' stockage_FSE rows. Its file is then deleted only if it exists and every lot
                ' stored in it is past the cutoff. Field values reach the Integer and String
                ' parameters by implicit conversion, which Option Strict Off allows.
                Do While Not rslot.EOF
                    'FSE relatives à un lot de fichiers acceptés + plus vieilles que "moisreference"
                    Delete_FSEduLot(rslot.Fields("ENV_CODE").Value)
                    'Supression du fichier TXT si unique dans le fichier
                    If Dir(rslot.Fields("ENV_BAL").Value & rslot.Fields("ENV_FICHIER").Value) <> "" Then
                        ' The Dir test above keeps Kill from raising an error into gesterr for a
                        ' file already gone. A file shared with a lot that is still recent, or in
                        ' another state, stays: two lots in one file, one past the cutoff and one
                        ' not, give False.
                        If FichierNeContientQueDesLotsAPurger(rslot.Fields("ENV_BAL").Value, rslot.Fields("ENV_FICHIER").Value, refdate) = True Then
                            SetFileAttributes(rslot.Fields("ENV_BAL").Value & rslot.Fields("ENV_FICHIER").Value, 128)
                            Kill(rslot.Fields("ENV_BAL").Value & rslot.Fields("ENV_FICHIER").Value)
                            Purge_FilesDeleted = Purge_FilesDeleted + 1
                        End If
                    End If
                    rslot.MoveNext()
                    ' DoEvents lets the progress timer tick and the window repaint between lots;
                    ' the wait cursor is set again afterwards because processing messages can
                    ' bring back the normal cursor.
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Loop
                rslot.Close()
                rslot = Nothing
                System.Windows.Forms.Application.DoEvents()
                'sup de la ligne concernant le lot dans ENVOI_LOT et le lot proprement dit
                rqo = "DELETE DISTINCTROW ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_DATE_RECEPT_ARL" & _
                    " From ENVOI_LOT" & _
                    " WHERE (((ENVOI_LOT.ENV_ETAT)=4) AND ((ENVOI_LOT.ENV_ACCEPTE)=Yes) AND ((ENVOI_LOT.ENV_DATE_RECEPT_ARL)<#" & datesuppr & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                base_envoi.Execute(rqo)

                'Lots de Fichiers réceptionnés manuellement ancien et retraités
                ' en fait ici , on ne gère que les lots marqués en traitmanuel....
                rqo = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_DATE_T_MANUEL, ENVOI_LOT.ENV_BAL, ENVOI_LOT.ENV_FICHIER" & _
                     " From ENVOI_LOT WHERE (((ENVOI_LOT.ENV_ETAT)=7) AND ((ENVOI_LOT.ENV_DATE_T_MANUEL)<#" & datesuppr & "#));"

                ' Second pass over lots with ENV_ETAT 7, aged by ENV_DATE_T_MANUEL instead of the
                ' ARL reception date; it takes the same per-lot steps, without the DoEvents calls.
                rslot = base_envoi.OpenRecordset(rqo)
                Do While Not rslot.EOF
                    'FSE relatives à un lot de fichiers f15 réceptionnés manuellement + plus vieilles que "moisreference"
                    Delete_FSEduLot(rslot.Fields("ENV_CODE").Value)
                    'suppression du fichier s'il est unique
                    If Dir(rslot.Fields("ENV_BAL").Value & rslot.Fields("ENV_FICHIER").Value) <> "" Then
                        If FichierNeContientQueDesLotsAPurger(rslot.Fields("ENV_BAL").Value, rslot.Fields("ENV_FICHIER").Value, refdate) = True Then
                            SetFileAttributes(rslot.Fields("ENV_BAL").Value & rslot.Fields("ENV_FICHIER").Value, 128)
                            Kill(rslot.Fields("ENV_BAL").Value & rslot.Fields("ENV_FICHIER").Value)
                            Purge_FilesDeleted = Purge_FilesDeleted + 1
                        End If
                    End If
                    rslot.MoveNext()
                Loop
                rslot.Close()
                rslot = Nothing

                'sup de la ligne concernant le lot dans ENVOI_LOT  
                rqo = "DELETE ENVOI_LOT.ENV_CODE FROM ENVOI_LOT WHERE (((ENVOI_LOT.ENV_ETAT)=7) AND ((ENVOI_LOT.ENV_DATE_T_MANUEL)<#" & datesuppr & "#));"

                ' The WHERE matches the SELECT just walked, so the rows whose FSE and files were
                ' handled are the ones deleted.
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                base_envoi.Execute(rqo)

                ' Both cleanups that follow depend on the lot deletions above. ARL rows whose lots
                ' were just removed now qualify for Delete_ARL_sansLot. Out-folder files whose
                ' ENVOI_LOT rows are gone are no longer found by
                ' SupprimerFichiersOutNonReferences, so they are deleted.
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                'ARL présents en base mais sans lot associés...
                Delete_ARL_sansLot(datesuppr)
                ' et FIC/MES/REM/VIR qui serait encore resté dans le out...
                SupprimerFichiersOutNonReferences()

            ' Only ARL rows with no lot are purged in this case; their RECEPTION_ARL rows and
            ' files are handled afterwards by Delete_ReceptionARL_sansARL.
            Case PURGEAUTO_TYPE.PURGEAUTO_ARL_NR    'ARL réceptionnés non remboursés et en base et de + "MS_ARCH" mois
                Delete_ARL_sansLot(datesuppr)

            ' Delete_RSP removes the RSP reception rows and files itself; its own handler keeps
            ' its failures from reaching gesterr.
            Case PURGEAUTO_TYPE.PURGEAUTO_RSP
                Delete_RSP(datesuppr)
                '********************************************************
                '                ERREURS RSP ( table Erreurs_RSP )
                '
                '********************************************************
            Case PURGEAUTO_TYPE.PURGEAUTO_ERREURS_TRAIT
                'REGLES OK ET STE : RESPECTIVEMENT LE CONTROLE DE DDN et RENSEIGNEMENTS SUP LAISSEE A L'APPRECIATION
                rqo = "DELETE DISTINCTROW ERREURS_RSP.*, ERREURS_RSP.ERSP_DATE_CORR, ERREURS_RSP.ERSP_CORRIGEE" & _
                    " From ERREURS_RSP" & _
                        " WHERE (((ERREURS_RSP.ERSP_DATE_RSP)<#" & datesuppr & "#) And ((ERREURS_RSP.ERSP_CORRIGEE)= True));"
                ' Only rows with ERSP_CORRIGEE true and an ERSP_DATE_RSP before the cutoff are
                ' removed, from base_envoi.
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                base_envoi.Execute(rqo)

                '********************************************************
                '                PAIEMENTS NON SIGNEES AGEES DE + DE moisref MOIS 
                '                         PAIEMENT CLASSIQUE
                '********************************************************
            Case PURGEAUTO_TYPE.PURGEAUTO_FSE_NON_SIGNEES
                ' Matches on the signature flag and the FSE date only, whatever the acceptance or
                ' cancellation state, then sweeps orphaned stockage_FSE rows as in the other FSE
                ' cases.
                rqo = "DELETE DISTINCTROW stockage_DES.SDES_FSE_SIGNEE, stockage_DES.SDES_DATFSE " & _
                    "From stockage_DES WHERE stockage_DES.SDES_FSE_SIGNEE=No And stockage_DES.SDES_DATFSE<#" & datesuppr & "#;"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

                'suppression des FSE n'existant plus 
                'CHANGEMENT STOCK FSE
                rqo = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                    "FROM stockage_FSE LEFT JOIN stockage_DES On stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                    "WHERE (((stockage_DES.SDES_CODE) Is Null));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)


                '********************************************************
                '                MESSAGES DE RETOURS REMBOURSEMENTS (ANR)
                '                    MESSAGES MES....00?.E ou R
                '                 contenu dans table RECEPTION_ARL
                '                    qui arrivent via le service
                '********************************************************
            Case PURGEAUTO_TYPE.PURGEAUTO_ANR_SERVICE
                ' Files are deleted first, from the REC_CHEMIN_FICHIER paths, and then the rows go
                ' with the same name-prefix and date filter. The seven prefixes must stay
                ' identical in both queries, or the files and the rows would no longer match.
                Dim rso As DAO.Recordset
                rqo = "Select RECEPTION_ARL.REC_NOM_FICHIER, RECEPTION_ARL.REC_DATE_RECEPT, RECEPTION_ARL.REC_CHEMIN_FICHIER" & _
                    " From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER) Like 'FIC*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'MES*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'REM*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'VIR*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'ETA*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'ARP*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'ETR*') AND ((RECEPTION_ARL.REC_DATE_RECEPT)<#" & datesuppr & "#));"
                rso = base_envoi.OpenRecordset(rqo)
                'suppression du vieux fichier
                Do While Not rso.EOF
                    ' A row whose path no longer exists skips the Kill but is still removed by the
                    ' DELETE below.
                    If Dir(rso.Fields("REC_CHEMIN_FICHIER").Value) <> "" Then
                        SetFileAttributes(rso.Fields("REC_CHEMIN_FICHIER").Value, 128)
                        Kill(rso.Fields("REC_CHEMIN_FICHIER").Value)
                        Purge_FilesDeleted = Purge_FilesDeleted + 1
                    End If
                    rso.MoveNext()
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                Loop
                rso.Close()
                rso = Nothing
                'supression des lignes dans receptionarl
                rqo = "DELETE RECEPTION_ARL.REC_NOM_FICHIER, RECEPTION_ARL.REC_DATE_RECEPT From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER) Like 'FIC*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'MES*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'REM*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'VIR*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'ETA*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'ARP*' Or (RECEPTION_ARL.REC_NOM_FICHIER) Like 'ETR*') AND ((RECEPTION_ARL.REC_DATE_RECEPT)<#" & datesuppr & "#));"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)
                '********************************************************
                '                RETOURS PAIEMENTS TRAITES 
                '
                '********************************************************
            Case PURGEAUTO_TYPE.PURGEAUTO_RETOURS_TRAIT

                'REGLES OK ET STE : RESPECTIVEMENT LE CONTROLE DE DDN et RENSEIGNEMENTS SUP LAISSEE A L'APPRECIATION
                rqo = "DELETE * FROM retourpaiements WHERE (RETOURTRAITE='T' AND datecreation<#" & datesuppr & "#);"
                ' RETOURTRAITE='T' limits this to processed returns; PURGEAUTO_RETOURS below drops
                ' that test and removes every return created before the cutoff.
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

            Case PURGEAUTO_TYPE.PURGEAUTO_RETOURS
                'REGLES OK ET STE : LAISSEE A L'APPRECIATION
                rqo = "DELETE * FROM retourpaiements WHERE (datecreation<#" & datesuppr & "#);"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

            Case PURGEAUTO_TYPE.PURGEAUTO_TIERS
                'REGLES OK ET STE : LAISSEE A L'APPRECIATION
                rqo = "DELETE * FROM paiements WHERE (datefds<#" & datesuppr & "#);"
                ' Filters on datefds alone, with no test on the payment's state.
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

            Case PURGEAUTO_TYPE.PURGEAUTO_ACTES
                ' Removes acts by datefse alone; nothing else is swept in this case before the
                ' shared cleanups.
                rqo = "DELETE * FROM actes WHERE (datefse<#" & datesuppr & "#);"
                Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
                bdd.Execute(rqo)

            ' An unknown type shows a message but does not leave the function: the shared cleanups
            ' below still run and the result is -1.
            Case Else
                MsgBox("Type de purge non implémentée...", MsgBoxStyle.Critical, "TransCAM")

        End Select

        'suppression de toutes les lignes dans RECEPTIONARL correspondant aux ARL supprimés
        Delete_ReceptionARL_sansFichiers()
        ' Runs after the missing-file pass. It removes the file, the ETA companion and the row for
        ' reception rows named ARL* whose ARL row no longer exists, e.g. rows left that way by
        ' Delete_ARL_sansLot.
        Delete_ReceptionARL_sansARL()

        ' Final sweep for every type that completes: stockage_STS rows whose SSTS_CODE_STOCK has
        ' no stockage_DES row left are removed, catching parents deleted by any case above.
        rqo = "DELETE DISTINCTROW stockage_STS.*, stockage_DES.SDES_CODE " & _
            "FROM stockage_STS LEFT JOIN stockage_DES ON stockage_STS.SSTS_CODE_STOCK = stockage_DES.SDES_CODE " & _
            "WHERE (((stockage_DES.SDES_CODE) Is Null));"
        Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(rqo)
        bdd.Execute(rqo)

        System.Windows.Forms.Cursor.Current = vstab
        ' -1 is the VB True value held in a Short; the error path returns 0.
        PurgeAuto = -1
        timer_maj_purge.Stop()
        Exit Function
gesterr:
        ' Shows the error in a message box and writes it to the log, restores the cursor, stops
        ' the timer, closes the lot recordset if it is still open, and returns 0.
        System.Windows.Forms.Cursor.Current = declare32.vbnormal
        MsgBox("Erreur " & Err.Number & " pendant la purge : " & ErrorToString() & vbCrLf & vbCrLf & "Il est très fortement déconseillé de continuer à télétransmettre avant d'avoir résolu ce problème et relancé une purge sans obtenir d'erreur.", MsgBoxStyle.Critical, "TransCAM")
        Log("Erreur " & Err.Number & " pendant la purge : " & ErrorToString() & ". Il est très fortement déconseillé de continuer à télétransmettre avant d'avoir résolu ce problème et relancé une purge sans obtenir d'erreur.")
        System.Windows.Forms.Cursor.Current = vstab
        timer_maj_purge.Stop()
        If Not rslot Is Nothing Then rslot.Close()
        rslot = Nothing
        PurgeAuto = False
    End Function


    'SUPPRESSION DES LIGNNNES DANS RECEPTION_ARL CORRESPONDANT A UN FICHIER SUPPRIMMME,,...!
    Public Sub Delete_ReceptionARL_sansFichiers()
        ' Two phases: walk every RECEPTION_ARL row and overwrite its name and path with #SUPPRIME#
        ' when Dir finds no file at the path, then delete all marked rows in one statement. Each
        ' marked row adds one to Purge_EnrDeleted. An error anywhere jumps to ErrSub at the end,
        ' which ends the sub without a message and skips the final DELETE.
        Dim rsARLREC As DAO.Recordset

        On Error GoTo ErrSub

        rsARLREC = base_envoi.OpenRecordset("select * from reception_arl")
        While Not rsARLREC.EOF
            'si le fichier n'existe plus
            If Dir(rsARLREC.Fields("rec_chemin_fichier").Value) = "" Then
                rsARLREC.Edit()
                rsARLREC.Fields("rec_chemin_fichier").Value = "#SUPPRIME#"
                rsARLREC.Fields("rec_nom_fichier").Value = "#SUPPRIME#"
                rsARLREC.Update(1)
                Purge_EnrDeleted = Purge_EnrDeleted + 1
            End If
            rsARLREC.MoveNext()
        End While
        rsARLREC.Close()
        rsARLREC = Nothing

        base_envoi.Execute("DELETE DISTINCTROW RECEPTION_ARL.REC_NOM_FICHIER From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER)='#SUPPRIME#'));")
ErrSub:
    End Sub

    ''' <summary>
    ''' Same marking and deletion as Delete_ReceptionARL_sansFichiers, limited to rows whose
    ''' rec_codebal equals identprat. Doubling the quotes keeps the literal valid, e.g. O'X is sent
    ''' as 'O''X'.
    ''' </summary>
    Public Sub Delete_ReceptionARL_sansFichiers_parpraticien(ByVal identprat As Object)
        Dim rsARLREC As DAO.Recordset

        On Error GoTo ErrSub

        rsARLREC = base_envoi.OpenRecordset("select * from reception_arl where rec_codebal='" & Replace("" & identprat, "'", "''") & "'")
        While Not rsARLREC.EOF
            'si le fichier n'existe plus
            If Dir(rsARLREC.Fields("rec_chemin_fichier").Value) = "" Then
                rsARLREC.Edit()
                rsARLREC.Fields("rec_chemin_fichier").Value = "#SUPPRIME#"
                rsARLREC.Fields("rec_nom_fichier").Value = "#SUPPRIME#"
                rsARLREC.Update(1)
                Purge_EnrDeleted = Purge_EnrDeleted + 1
            End If
            rsARLREC.MoveNext()
        End While
        rsARLREC.Close()
        rsARLREC = Nothing

        ' Only this identprat's rows are marked above, but the DELETE removes every row carrying
        ' #SUPPRIME#.
        base_envoi.Execute("DELETE DISTINCTROW RECEPTION_ARL.REC_NOM_FICHIER From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER)='#SUPPRIME#'));")

ErrSub:

    End Sub

    ' SUPPRESSION DES LIGNES DE RECEPTIONARL CORRESPONDANT A DES ARL SUPPRIMES OU N'EXISTANT PAS
    Public Sub Delete_ReceptionARL_sansARL()
        Dim rsARLREC As DAO.Recordset
        On Error GoTo ErrSub

        ' Selects RECEPTION_ARL rows whose file name starts with ARL and which no ARL row points
        ' to through ARL_CODE_RECEPTION. For each one, the file and its ETA companion are deleted
        ' when present and the row is marked; all marked rows then go in one DELETE.
        rsARLREC = base_envoi.OpenRecordset("SELECT DISTINCTROW RECEPTION_ARL.*, ARL.ARL_CODE FROM RECEPTION_ARL LEFT JOIN ARL ON RECEPTION_ARL.REC_CODE = ARL.ARL_CODE_RECEPTION WHERE ARL.ARL_CODE Is Null AND RECEPTION_ARL.REC_NOM_FICHIER Like 'ARL*'")
        While Not rsARLREC.EOF
            'on supprime le fichier correspondant si il n'a pas deja ete supprimm
            If Dir(rsARLREC.Fields("REC_CHEMIN_FICHIER").Value) <> "" Then
                SetFileAttributes(rsARLREC.Fields("REC_CHEMIN_FICHIER").Value, 128)
                Kill(rsARLREC.Fields("REC_CHEMIN_FICHIER").Value)
                Purge_FilesDeleted = Purge_FilesDeleted + 1
            End If

            'on supprime egalement le focu de RÉPONSe
            Dim chemin As String
            ' The companion path drops the last 8 characters, adds ETA, then adds back the last 5,
            ' so the three characters just before those 5 become ETA: ABCDEFGHIJ gives ABETAFGHIJ.
            ' A path shorter than 8 characters makes Left fail, which jumps to ErrSub and ends the
            ' sub.
            chemin = Left(rsARLREC.Fields("REC_CHEMIN_FICHIER").Value, (Len(rsARLREC.Fields("REC_CHEMIN_FICHIER").Value) - 8)) & "ETA" & Right(rsARLREC.Fields("REC_CHEMIN_FICHIER").Value, 5)
            If Dir(chemin, FileAttribute.Normal) <> "" Then
                SetFileAttributes(chemin, 128)
                Kill(chemin)
                Purge_FilesDeleted = Purge_FilesDeleted + 1
            End If

            ' The row is marked whether or not either file existed, so every selected row is
            ' removed by the final DELETE.
            rsARLREC.Edit()
            rsARLREC.Fields("REC_CHEMIN_FICHIER").Value = "#SUPPRIME#"
            rsARLREC.Fields("REC_NOM_FICHIER").Value = "#SUPPRIME#"
            rsARLREC.Update(1)
            Purge_EnrDeleted = Purge_EnrDeleted + 1
            rsARLREC.MoveNext()
        End While
        rsARLREC.Close()
        rsARLREC = Nothing
        base_envoi.Execute("DELETE DISTINCTROW RECEPTION_ARL.REC_NOM_FICHIER From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER)='#SUPPRIME#'));")
ErrSub:
    End Sub
    Public Sub Delete_ARL_sansLot(ByVal datesuppr As String)
        Dim rsARLBAL As DAO.Recordset

        On Error GoTo ErrSub

        ' The LEFT JOIN to ENVOI_LOT with ENV_CODE Is Null keeps ARL rows that no lot refers to.
        ' The second LEFT JOIN keeps them even without a RECEPTION_ARL match, because a null
        ' REC_DATE_RECEPT is accepted alongside dates before the cutoff.
        rsARLBAL = base_envoi.OpenRecordset("SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_NOM_PRAT, ARL.ARL_TYPE_CODE_TRAIT, ARL.ARL_CODE_TRAIT, ARL.ARL_LIBELLE_TRAIT, RECEPTION_ARL.REC_CHEMIN_FICHIER, RECEPTION_ARL.REC_NOM_FICHIER, RECEPTION_ARL.REC_DATE_RECEPT" & _
               " FROM (ARL LEFT JOIN ENVOI_LOT ON ARL.ARL_CODE = ENVOI_LOT.ENV_CODE_ARL) LEFT JOIN RECEPTION_ARL ON ARL.ARL_CODE_RECEPTION = RECEPTION_ARL.REC_CODE" & _
               " WHERE (((ENVOI_LOT.ENV_CODE) Is Null) AND (RECEPTION_ARL.REC_DATE_RECEPT < #" & datesuppr & "# OR RECEPTION_ARL.REC_DATE_RECEPT IS NULL));")

        ' Once the recordset is open, a failing statement moves on to the next one instead of
        ' ending the sub, so the loop and the final DELETE still run.
        On Error Resume Next
        While Not rsARLBAL.EOF
            rsARLBAL.Edit()
            ' Only ARL_CODE_TRAIT is overwritten; the DELETE below then removes every ARL row that
            ' carries the marker.
            rsARLBAL.Fields("ARL_CODE_TRAIT").Value = "#SUPPRIME#"
            rsARLBAL.Update(1)
            Purge_EnrDeleted = Purge_EnrDeleted + 1
            rsARLBAL.MoveNext()
        End While
        rsARLBAL.Close()
        rsARLBAL = Nothing
        base_envoi.Execute("DELETE From ARL WHERE ARL_CODE_TRAIT='#SUPPRIME#'")

ErrSub:
    End Sub
    Public Sub Delete_RSP(ByVal datesuppr As String)
        Dim rsRSP As DAO.Recordset
        Dim fic_path As String

        On Error GoTo ErrSub

        'on supprimes egalement les fichiers accusés de traitement transmis correspondants a ces rsp, automatique. pas d'écrans de confirmation de purge des rsp...


        rsRSP = base_envoi.OpenRecordset("SELECT DISTINCTROW RECEPTION_ARL.* From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER) Like 'RSP*') AND ((RECEPTION_ARL.REC_DATE_RECEPT)<#" & datesuppr & "#));")
        While Not rsRSP.EOF

            'supression du vieux fichier retour rsp
            If Dir(rsRSP.Fields("REC_CHEMIN_FICHIER").Value) <> "" Then
                SetFileAttributes(rsRSP.Fields("REC_CHEMIN_FICHIER").Value, 128)
                Kill(rsRSP.Fields("REC_CHEMIN_FICHIER").Value)
                Purge_FilesDeleted = Purge_FilesDeleted + 1
            End If

            'supression du vieux fic_accuse de traitement 
            fic_path = Left(rsRSP.Fields("REC_CHEMIN_FICHIER").Value, (Len(rsRSP.Fields("REC_CHEMIN_FICHIER").Value) - 8)) & "ETR" & Right(rsRSP.Fields("REC_CHEMIN_FICHIER").Value, 5)
            ' fic_path is built like the ETA path in Delete_ReceptionARL_sansARL, with ETR
            ' replacing the three characters before the last five: ABCDEFGHIJ gives ABETRFGHIJ.
            If Dir(fic_path, FileAttribute.Normal) <> "" Then
                SetFileAttributes(fic_path, 128)
                Kill(fic_path)
                Purge_FilesDeleted = Purge_FilesDeleted + 1
            End If

            rsRSP.Edit()
            rsRSP.Fields("REC_CHEMIN_FICHIER").Value = "#SUPPRIME#"
            rsRSP.Fields("REC_NOM_FICHIER").Value = "#SUPPRIME#"
            rsRSP.Update(1)
            Purge_EnrDeleted = Purge_EnrDeleted + 1
            rsRSP.MoveNext()
        End While
        rsRSP.Close()
        rsRSP = Nothing


        base_envoi.Execute("DELETE DISTINCTROW RECEPTION_ARL.REC_NOM_FICHIER From RECEPTION_ARL WHERE (((RECEPTION_ARL.REC_NOM_FICHIER)='#SUPPRIME#'));")
        ' Keeps the normal path out of the ErrSub handler below.
        Exit Sub

ErrSub:
        ' Once the recordset is open, execution continues after the failing statement, so one
        ' failing file or row does not stop the rest.
        If rsRSP Is Nothing Then Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Counts the rows a DELETE would remove by replacing its first six characters with SELECT and
    ''' opening the result on base_envoi, e.g. DELETE * FROM t WHERE x becomes SELECT * FROM t WHERE
    ''' x. MoveLast is needed because a DAO recordset's RecordCount reflects only the rows visited
    ''' so far. Any other statement leaves rqoTemp empty, and with no handler here, errors go to the
    ''' caller's handler.
    ''' </summary>
    Public Function CompterEnregistrements(ByVal rqo As String) As Integer
        Dim rsaux As DAO.Recordset
        Dim rqoTemp As String = ""
        If UCase(Left(rqo, 6)) = "DELETE" Then
            rqoTemp = "SELECT" & Right(rqo, Len(rqo) - 6)
        End If
        rsaux = base_envoi.OpenRecordset(rqoTemp)
        If Not rsaux.EOF Then
            rsaux.MoveLast(0)
            CompterEnregistrements = rsaux.RecordCount
        Else
            CompterEnregistrements = 0
        End If
        rsaux.Close()
        rsaux = Nothing
    End Function

    ''' <summary>
    ''' Deletes the lot's stockage_DES rows by SDES_NO_LOT, then sweeps stockage_FSE rows left
    ''' without a parent, taking each count before its Execute. The sweep covers the whole table, so
    ''' it also removes orphans left by earlier deletes.
    ''' </summary>
    Public Sub Delete_FSEduLot(ByVal NoLot As Integer)
        'Supprime les FSE du lot "criteres"
        Dim critere As String
        critere = ""

        critere = "DELETE DISTINCTROW stockage_DES.SDES_NO_LOT From stockage_DES WHERE (((stockage_DES.SDES_NO_LOT)=" & CStr(NoLot) & "));"
        Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(critere)
        bdd.Execute(critere)

        'suppression des FSE n'existant plus avec le stockage_des
        critere = "DELETE DISTINCTROW stockage_FSE.*, stockage_DES.SDES_CODE " & _
                  "FROM stockage_FSE LEFT JOIN stockage_DES ON stockage_FSE.SFSE_CODE_STOCK = stockage_DES.SDES_CODE " & _
                  "WHERE (((stockage_DES.SDES_CODE) Is Null));"
        Purge_EnrDeleted = Purge_EnrDeleted + CompterEnregistrements(critere)
        bdd.Execute(critere)

    End Sub
    ''' <summary>
    ''' True only when every ENVOI_LOT row stored under this mailbox path and file name is finished
    ''' and older than refdate. ETATLOT_ARLRECU lots need ENV_ACCEPTE true and an ARL reception date
    ''' before refdate; ETATLOT_TRAITEMANUELLEMENT lots need a manual-processing date before
    ''' refdate. Any other state returns False at once, and no matching rows at all give True.
    ''' </summary>
    Public Function FichierNeContientQueDesLotsAPurger(ByVal bal As String, ByVal fic As String, ByVal refdate As Object) As Boolean
        Dim rqo As String = ""
        Dim rslot As DAO.Recordset
        Dim dateref As Date

        ' refdate arrives as Object and is converted here; with no handler in this function, a
        ' value that is not a date raises an error to the caller.
        dateref = refdate

        rqo = "SELECT ENV_ETAT, ENV_ACCEPTE, ENV_DATE_RECEPT_ARL, ENV_DATE_T_MANUEL From ENVOI_LOT WHERE "
        ' Quotes are doubled so that names containing an apostrophe still form a valid literal.
        rqo = rqo & "(ENVOI_LOT.ENV_BAL = '" & Replace(bal, "'", "''") & "' and ENVOI_LOT.ENV_FICHIER = '" & Replace(fic, "'", "''") & "')"

        rslot = base_envoi.OpenRecordset(rqo)
        Do While Not rslot.EOF
            Select Case rslot.Fields("ENV_ETAT").Value
                Case EtatLot.ETATLOT_ARLRECU
                    'lot traité via arl
                    If NullDonneVide(rslot.Fields("ENV_DATE_RECEPT_ARL")) = "" Then
                        'pas de date ARL
                        FichierNeContientQueDesLotsAPurger = False
                        ' Each early exit closes the recordset first, since the function returns
                        ' from inside the loop.
                        rslot.Close()
                        Exit Function
                    Else
                        ' Both conditions must hold: an accepted lot whose ARL date falls on the
                        ' cutoff day is not strictly earlier, so the whole file is kept.
                        If rslot.Fields("ENV_ACCEPTE").Value = True And rslot.Fields("ENV_DATE_RECEPT_ARL").Value < dateref Then
                            'purgeable
                        Else
                            ' non purgeable
                            FichierNeContientQueDesLotsAPurger = False
                            rslot.Close()
                            Exit Function
                        End If
                    End If
                Case EtatLot.ETATLOT_TRAITEMANUELLEMENT
                    'lot traité manuellement
                    If NullDonneVide(rslot.Fields("ENV_DATE_T_MANUEL")) = "" Then
                        'pas de date traitement manuel
                        FichierNeContientQueDesLotsAPurger = False
                        rslot.Close()
                        Exit Function
                    Else
                        If rslot.Fields("ENV_DATE_T_MANUEL").Value < dateref Then
                            'purgeable
                        Else
                            ' non purgeable
                            FichierNeContientQueDesLotsAPurger = False
                            rslot.Close()
                            Exit Function
                        End If
                    End If
                Case Else
                    'lot non terminé ou indéterminé ( cf erreur lors de décomposition par exemple) ou non créé comme les lots manuels
                    FichierNeContientQueDesLotsAPurger = False
                    rslot.Close()
                    Exit Function
            End Select
            rslot.MoveNext()
        Loop
        rslot.Close()

        ' Reached only after every row has passed one of the two purgeable branches, or when no
        ' row matched.
        FichierNeContientQueDesLotsAPurger = True
    End Function

	''' <summary>
	''' Deletes files in each mailbox's out folder that no ENVOI_LOT row names. The mailbox root and
	''' the out subfolder come from the general/balpath and outbox/balinpath keys of tcecini,
	''' falling back to the given defaults, and each is made to end in a backslash. Folder names are
	''' gathered first and filtered in a second loop, because each Dir call with a pattern restarts
	''' the single enumeration that Dir() continues.
	''' </summary>
	Public Sub SupprimerFichiersOutNonReferences()
		Dim i As Integer
		Dim cbuff As String = Space(255)
		Dim bal As String = ""
		Dim rep As String = ""
		Dim fic As String = ""
		Dim tbbal() As String = Nothing
		Dim nbbal As Short
		Dim outbal As String = ""
        Dim rslot As DAO.Recordset

		cbuff = Space(255)
		' GetPrivateProfileString returns the number of characters copied into cbuff, so
		' Left(cbuff, i) drops the buffer's trailing spaces; a 9-character value gives i = 9 and,
		' after the backslash check, a 10-character path.
		i = GetPrivateProfileString("general", "balpath", "C:\TransCAM\BAL\", cbuff, 255, tcecini)
		bal = Trim(Left(cbuff, i))
		If Right(bal, 1) <> "\" Then bal = bal & "\"

		cbuff = Space(255)
		i = GetPrivateProfileString("outbox", "balinpath", "Out\", cbuff, 255, tcecini)
		outbal = Trim(Left(cbuff, i))
		If Right(outbal, 1) <> "\" Then outbal = outbal & "\"
		nbbal = 0

		' Dir with FileAttribute.Directory returns plain files as well as folders. Entries
		' starting with a dot are skipped, and plain file names are dropped by the next loop
		' because they have no out subfolder.
		rep = Dir(bal & "*.*", FileAttribute.Directory)
		Do While Len(rep) > 0
			If Left(rep, 1) <> "." Then
				nbbal = nbbal + 1
				' Resizing to nbbal leaves index 0 unused, so the names occupy 1 to nbbal.
				ReDim Preserve tbbal(nbbal)
				tbbal(nbbal) = rep
			End If
			rep = Dir()
		Loop
		For i = 1 To nbbal
			' A blanked entry is skipped by the deletion loop below.
			If Dir(bal & tbbal(i) & "\" & outbal, FileAttribute.Directory) = "" Then
				tbbal(i) = ""
			End If
		Next i

		' All lot rows are loaded once and searched with FindFirst for each file found.
		rslot = base_envoi.OpenRecordset("select env_code, env_bal, env_fichier from envoi_lot")

		For i = 1 To nbbal
			If Len(tbbal(i)) > 0 Then
				fic = Dir(bal & tbbal(i) & "\" & outbal & "*.*", FileAttribute.Normal)
				Do While Len(fic) > 0
					' env_bal must hold the full out-folder path with its trailing backslash, e.g.
					' root R\, mailbox P1 and out folder Out\ give R\P1\Out\, and env_fichier must
					' equal the file name.
					rslot.FindFirst("env_bal = '" & Replace(bal & tbbal(i) & "\" & outbal, "'", "''") & "' and env_fichier = '" & Replace(fic, "'", "''") & "'")
					' A file with no matching lot row is deleted; each out folder gets one Dir()
					' enumeration with no other Dir call inside it.
					If rslot.NoMatch = True Then
						SetFileAttributes(bal & tbbal(i) & "\" & outbal & fic, 128)
						Kill(bal & tbbal(i) & "\" & outbal & fic)
						Purge_FilesDeleted = Purge_FilesDeleted + 1
					End If
					fic = Dir()
				Loop
			End If
		Next i
        rslot.Close()
        rslot = Nothing
	End Sub
	
	''' <summary>
	''' Copies TransCAM.log in the application folder to TransCAM.log.old, then rewrites
	''' TransCAM.log from the copy. It keeps lines that do not start with a date and lines whose
	''' first ten characters form a date after the cutoff. Any error jumps to gesterr and ends the
	''' sub with no message.
	''' </summary>
	Public Sub PurgeLog(ByVal iduree As PURGEAUTO_DUREE)
        Dim refdate As Date
        Dim rch, smass, dossier, fic_in, fic_out As String
		
		On Error GoTo gesterr
		
		' Same mapping from age to cutoff as in PurgeAuto.
		Select Case iduree
			Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_90j
				refdate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, -90, DateAndTime.Today)
			Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_6m
				refdate = DateAdd(DateInterval.Month, -6, Today)
			Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_1a
				refdate = DateAdd(DateInterval.Year, -1, Today)
			Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_18m
				refdate = DateAdd(DateInterval.Month, -18, Today)
			Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_2a
				refdate = DateAdd(DateInterval.Year, -2, Today)
			Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_3a
				refdate = DateAdd(DateInterval.Year, -3, Today)
			Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_4a
				refdate = DateAdd(DateInterval.Year, -4, Today)
			Case PURGEAUTO_DUREE.PURGEAUTO_DUREE_5a
				refdate = DateAdd(DateInterval.Year, -5, Today)
		End Select
		smass = VB6.Format(refdate, "mm/dd/yyyy")
        dossier = My.Application.Info.DirectoryPath
		If Right(dossier, 1) <> "\" Then dossier = dossier & "\"
        ' The copy serves as input so that TransCAM.log itself can be reopened with
        ' OpenMode.Output, which empties it before the kept lines are written back.
        FileCopy(dossier + "TransCAM.log", dossier + "TransCAM.log.old")
        fic_in = dossier + "TransCAM.log.old"
        fic_out = dossier + "TransCAM.log"
		
		FileOpen(1, fic_in, OpenMode.Input)
		FileOpen(2, fic_out, OpenMode.Output)
		
		Do While Not EOF(1)
			rch = LineInput(1)
            ' IsDate and CDate read the first ten characters with the current culture's date
            ' settings. A line dated exactly on the cutoff day is dropped because the test is
            ' strictly greater, while lines without a leading date are always kept.
            If IsDate(Left(rch, 10)) Then
				If CDate(Left(rch, 10)) > refdate Then
					PrintLine(2, rch)
				End If
            Else
                PrintLine(2, rch)
			End If
		Loop
		
		FileClose(1)
        FileClose(2)
        Exit Sub
gesterr:
	End Sub
	
End Module
