' Reads a health professional card through the Fisisv32 reader calls, turns the returned text
' buffers into SSVBloc structures and makes one of the card's situations the current one for
' billing. lire_carte_ps polls the reader and passes each return code through
' controle_erreur_lecture_cps, which decides whether to stop, retry, clear the PIN or quit.
' charger_carte_ps then fetches up to five situation blocks into situcps and normalises them. When
' the card has a single situation, it loads the specialty-dependent data (act prices, fund number,
' options, complementary insurers) from the DAO database bdd. Replacement and health-centre cards
' are resolved against the remplacant and praticien tables, whose values overwrite the card's
' situation fields. A parallel set of members ending in 2 reads a second card into bloc1cps2 and
' situcps2, and all state is held in module-level fields that are shared with forms, under
' text-mode (case-insensitive) string comparison.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module vbcartecps
    ''' <summary>
    ''' Module-wide recordset shared by charge_cps_remp and charge_cps_CS; each of them reopens it,
    ''' so a caller must not rely on its position across those calls.
    ''' </summary>
    Public rs As DAO.Recordset
    Public modecentredesante As Boolean
    ''' <summary>
    ''' Reset to 0 before each card read and set to 1 once a replaced practitioner has been applied;
    ''' -99 after the choixremplace dialog is treated as no choice and turned back to 0.
    ''' </summary>
    Public moderemplacement As Short
    Public identremplace As String
    Public cleidentremplace As String
    Public identremplacant As String
    Public cleidentremplacant As String
    Public nosituremplace As Short
    Public nomremplace As String
    Public prenomremplace As String
    Public nomremplacant As String
    Public prenomremplacant As String
    Public gestionCCAM As Boolean
    Public gestionNGAP As Boolean
    Public gestionExecutant As Boolean
    Public utilisationSTS As Boolean
    Public STSassistanceAuto As Boolean
    Public STSaffichageInformation As Boolean
    Public PSutilisationSTS As Boolean
    ''' <summary>
    ''' Holds True (-1 as a Short) while a card is loaded and 0 after enleve_cps; lire_carte_ps
    ''' reloads the card whenever this is 0, even if the name has not changed.
    ''' </summary>
    Public cpspresente As Short
    ''' <summary>
    ''' When set, the card-absent code 61441 is treated as a silent cancel instead of going through
    ''' controle_erreur_lecture_cps and its message box.
    ''' </summary>
    Public pasdemessagecpsnonpresente As Boolean
    Public bloc1cps2 As SSVBloc
    Public bloc1cps As SSVBloc
    Public typps As String
    ''' <summary>
    ''' Index into situcps of the situation in use; enleve_cps puts it back to 0 unless cpsmanuelle
    ''' is set, and the specialty loaders all read situcps(situec).
    ''' </summary>
    Public situec As Short
    Public situec2 As Short
    Public identtableprat As Integer
    Public CaisseExecutant As Short
    Public ecccps As Short
    Public identcps As String
    Public nomcps As String
    Public nomcps2 As String
    ''' <summary>
    ''' Scratch buffer that is refilled with spaces before every FISISV_RecupStruct call, so that a
    ''' previous block's text cannot leak into the next parse.
    ''' </summary>
    Public tb As String
    ''' <summary>
    ''' Next situation slot to fetch; once the fetch loop in charger_carte_ps ends it equals the
    ''' number of situations read plus one, which drives the single or multiple situation choice.
    ''' </summary>
    Public indbcps As Integer
    ''' <summary>
    ''' Guard against re-entrant reads: lire_carte_ps returns at once while it is non-zero, because
    ''' DoEvents inside the read can re-fire the polling timer.
    ''' </summary>
    Public enlecturecps As Short
    Public enlecturecps2 As Short
    Public ret As Integer
    ''' <summary>
    ''' Polling intervals given to the caller's timer: the long one after a successful identity
    ''' read, the short one after a failed one.
    ''' </summary>
    Public timerlongcps As Integer
    Public timercourtcps As Integer

    ''' <summary>
    ''' Field indexes into the identity block (block 0) returned by FISISV_RecupStruct.
    ''' </summary>
    Public Const CPS_TYPE_CARTE As Short = 0 'Type de carte (Professionnel, Remplacant, Centre de Santé)
    Public Const CPS_TYPE_IDENT As Short = 1 'Type de l'identification 
    Public Const CPS_NUMERO_IDENT As Short = 2 'Numéro d'identification
    Public Const CPS_CLE_IDENT As Short = 3  'Cle d'identification
    Public Const CPS_CIVILITE As Short = 4 'Civilité
    Public Const CPS_NOM As Short = 5 ' Nom
    Public Const CPS_PRENOM As Short = 6 'Prenom

    ''' <summary>
    ''' Field indexes into each situation block (blocks 1 to 5).
    ''' </summary>
    Public Const CPS_NUMERO_SITUATION As Short = 0 'Numéro de situation
    Public Const CPS_MODE_EXERCICE As Short = 1 'Mode d'exercice
    Public Const CPS_STATUT_EXERCICE As Short = 2 'Statut d'exercice
    Public Const CPS_SECTEUR_ACTIVITE As Short = 3
    Public Const CPS_TYPE_IDENT_STRUCTURE As Short = 4 'Type d'identification de la structure
    Public Const CPS_IDENT_STRUCTURE As Short = 5 'Identification de la structure
    Public Const CPS_CLE_IDENT_STRUCTURE As Short = 6 ' Clé de l'identification de la structure
    Public Const CPS_RAISON_SOCIALE_STRUCTURE As Short = 7 'Raison sociale de la structure
    Public Const CPS_IDENT_FACTURATION As Short = 8 ' Identification de facturation (identifiant de la structure)
    Public Const CPS_CLE_IDENT_FACTURATION As Short = 9 'Clé de l'identification de facturation
    Public Const CPS_IDENT_REMPLACE As Short = 10 ' Identification du remplacé
    Public Const CPS_CLE_IDENT_REMPLACE As Short = 11 'Clé de l'identification du remplacé
    Public Const CPS_CODE_CONVENTION As Short = 12 'Code de convention
    Public Const CPS_CODE_SPECIALITE As Short = 13 'Code spécialité
    Public Const CPS_ZONE_TARIFAIRE As Short = 14 'Zone tarifaire
    Public Const CPS_ZONE_IK As Short = 15 ' Zone kilométrique
    Public Const CPS_AGREMENT1 As Short = 16 'Type de carte de remplacement
    Public Const CPS_AGREMENT2 As Short = 17 'Agrément second
    Public Const CPS_AGREMENT3 As Short = 18 'Agrément tier
    Public Const CPS_HABILITATION_FSE As Short = 19 'Habilitation "flux SESAM" : transmission en mode flux SESAM (FSE)
    Public Const CPS_HABILITATION_LOT As Short = 20 'Habilitation "Lots" en ligne: transmission en mode lot (FSE de groupe)

    ''' <summary>
    ''' Slots 1 to 5 receive the card's situations in block order; slot 0 is never filled by this
    ''' module.
    ''' </summary>
    Public situcps(5) As SSVBloc
    Public situcps2(5) As SSVBloc

    Public optioncoordination As New Compatibility.VB6.FixedLengthString(1)
    Public datepreminstall As New Compatibility.VB6.FixedLengthString(10)
    Public dateinstallsm As New Compatibility.VB6.FixedLengthString(10)

    ''' <summary>
    ''' Loads the night, holiday and emergency supplement prices for the current situation's
    ''' specialty, plus the SFI variants for specialty 21. It can then reconcile personal tariffs
    ''' with prixprestE, and it rebuilds Formsoin.List1 with the listable acts. The specialty is put
    ''' into the SQL through Trim(Str(CDbl(...))), so a card value "01" becomes "1" and matches rows
    ''' stored without a leading zero.
    ''' </summary>
    Sub chargementprestanuitferie()
        Dim rsactes As DAO.Recordset
        Dim r2 As DAO.Recordset
        Rem vérifs si la prestation est bien déclarée pour la spécialité
        sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & "' and acte_saisi='NUIT'"
        rsactes = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' Both EOF and BOF true means no row; in that case the global supplement keeps whatever
        ' value it already held.
        If rsactes.EOF And rsactes.BOF Then
        Else
            complementprestationnuit = rsactes.Fields("prix_acte").Value

            ' An old price is only kept when both the old price and its end date are present;
            ' otherwise 0 and FromOADate(0) (the OLE automation base date) stand for no previous
            ' tariff.
            If IsDBNull(rsactes.Fields("ancien_prix_acte").Value) Or IsDBNull(rsactes.Fields("ANCIEN_PRIX_DATE_FIN").Value) Then
                anciencomplementprestationnuit = 0
                anciennedatecomplementprestationnuit = DateTime.FromOADate(0)
            Else
                anciencomplementprestationnuit = rsactes.Fields("ancien_prix_acte").Value
                anciennedatecomplementprestationnuit = rsactes.Fields("ANCIEN_PRIX_DATE_FIN").Value
            End If
        End If
        rsactes.Close()
        rsactes = Nothing

        sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & "' and acte_saisi='FERIE'"
        rsactes = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsactes.EOF And rsactes.BOF Then
        Else
            complementprestationferie = rsactes.Fields("prix_acte").Value
        End If
        rsactes.Close()
        rsactes = Nothing

        sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & "' and acte_saisi='URGENCE'"
        rsactes = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsactes.EOF And rsactes.BOF Then
        Else
            complementprestationurgence = rsactes.Fields("prix_acte").Value
        End If
        rsactes.Close()
        rsactes = Nothing

        ' String comparison on the specialty field (index 13); the SFI night and holiday
        ' supplements are only loaded for "21".
        If situcps(situec).Fields(13) = "21" Then
            sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & "' and acte_saisi='NUITSFI'"
            rsactes = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rsactes.EOF And rsactes.BOF Then
            Else
                complementprestationnuitsfi = rsactes.Fields("prix_acte").Value
            End If
            rsactes.Close()
            rsactes = Nothing

            sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & "' and acte_saisi='FERIESFI'"
            rsactes = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rsactes.EOF And rsactes.BOF Then
            Else
                complementprestationferiesfi = rsactes.Fields("prix_acte").Value
            End If
            rsactes.Close()
            rsactes = Nothing
        End If
        ' The per-practitioner switch is stored under the billing identifier followed by
        ' "TARIFSSECU" and defaults to "0"; only "1" turns on the tariff comparison.
        If Trim(LireParametre(bdd, situcps(situec).Fields(CPS_IDENT_FACTURATION) & "TARIFSSECU", "0")) = "1" Then
            sqlstr = "select * from saisie_actes" & posteuro & " where (specialite='" & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & "' or specialite='ALL') and acte_saisi<>'FERIE' and acte_saisi<>'NUIT' and acte_saisi<>'FERIESFI' and acte_saisi<>'NUITSFI'  order by acte_saisi"
            ' Opened as a dynaset rather than a snapshot because the loop below may edit prix_acte
            ' in place.
            rsactes = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If rsactes.EOF And rsactes.BOF Then
                'pas de prestation associée à la spécialité dans SAISIE_ACTES_POSTE
            Else
                Dim reponsejour As Integer
                Dim effectueversionnewtarif As Boolean
                'vérifier la correspondance avec la NGAP
                Do Until rsactes.EOF

                    ' Once the user answers Cancel, effectueversionnewtarif stays True, so every
                    ' later row is skipped without a query but the loop still walks to EOF.
                    If Not effectueversionnewtarif Then
                        If videsinull(rsactes.Fields("acte_saisi")) <> "" Then
                            ' Only prixprestE rows whose finvalid is after today count; the date
                            ' is formatted month/day/year inside # delimiters as DAO SQL date
                            ' literals require, and apostrophes in the act code are doubled.
                            sqlstr = "select * from prixprestE where prestation='" & Replace(CStr(rsactes.Fields("acte_saisi").Value), "'", "''") & "' and specia=" & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & " and convention=" & situcps(situec).Fields(CPS_CODE_CONVENTION) & " and finvalid>#" & VB6.Format(Now, "mm/dd/yyyy") & "#"
                            r2 = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                            If r2.EOF And r2.BOF Then
                            Else
                                If r2.Fields("prixconv").Value <> rsactes.Fields("prix_acte").Value Then
                                    reponsejour = MsgBox("Le tarif de l'acte " & rsactes.Fields("acte_saisi").Value & " a changé dans la NGAP. (de " & VB6.Format(rsactes.Fields("prix_acte").Value, "####.00") & " à " & VB6.Format(r2.Fields("prixconv").Value, "####.00") & ")" & vbCrLf & "Voulez-vous modifier votre tarif personnel maintenant ?", vbYesNoCancel)
                                    ' MsgBox returns 2 for Cancel and 6 for Yes: Cancel stops
                                    ' further prompting, Yes copies the reference price into the
                                    ' personal row, and No leaves that row unchanged.
                                    If reponsejour = 2 Then
                                        effectueversionnewtarif = True
                                    Else
                                        If reponsejour = 6 Then
                                            rsactes.Edit()
                                            rsactes.Fields("prix_acte").Value = r2.Fields("prixconv").Value
                                            rsactes.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
                                        End If
                                    End If
                                End If
                            End If
                            r2.Close()
                            r2 = Nothing
                        End If
                    End If
                    rsactes.MoveNext()
                Loop

            End If
            rsactes.Close()
            rsactes = Nothing
        End If
        ' The list is cleared first so that switching to another card never mixes in the previous
        ' specialty's acts; rows flagged pasliste are left out.
        My.Forms.Formsoin.List1.Items.Clear()
        sqlstr = "select * from saisie_actes" & posteuro & " where (specialite='" & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & "' or specialite='ALL') and acte_saisi<>'FERIE' and acte_saisi<>'NUIT' and acte_saisi<>'FERIESFI' and acte_saisi<>'NUITSFI' and pasliste = false order by acte_saisi"
        rsactes = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsactes.EOF And rsactes.BOF Then

        Else
            Do Until rsactes.EOF
                If videsinull(rsactes.Fields("acte_saisi")) <> "" Then
                    ' An empty posteuro table suffix labels prices with " F.", any other suffix
                    ' with " E."; the act and the price are separated by a tab character.
                    If posteuro = "" Then
                        My.Forms.Formsoin.List1.Items.Add(videsinull(rsactes.Fields("acte_saisi")) & Chr(9) & VB6.Format(zerorsinull(rsactes.Fields("prix_acte")), "#######0.00") & " F.")
                    Else
                        My.Forms.Formsoin.List1.Items.Add(videsinull(rsactes.Fields("acte_saisi")) & Chr(9) & VB6.Format(zerorsinull(rsactes.Fields("prix_acte")), "#######0.00") & " E.")
                    End If
                    Dim nouvelind
                    nouvelind = My.Forms.Formsoin.List1.Items.Count
                End If

                rsactes.MoveNext()
            Loop
        End If
        rsactes.Close()
        rsactes = Nothing
        voirbaseselonspecialite(situcps(situec).Fields(CPS_CODE_SPECIALITE))
        ' tnatb is hidden for every specialty except 37 to 40, where its visibility is left as it
        ' was; case 50 does the same as Case Else.
        Select Case situcps(situec).Fields(CPS_CODE_SPECIALITE)
            Case 50
                fMainForm.tnatb.Visible = False
            Case 37 To 40
            Case Else
                fMainForm.tnatb.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' Turns a reader return code into an action code for the caller: 0 success, 1 stop, 2 retry, 3
    ''' clear the PIN and retry, 4 ask whether to retry or quit; most branches first show a message.
    ''' Select Case takes the first matching branch, so the specific codes above 65280 (65313,
    ''' 65535) are matched before the generic Is &gt; 65280 branch. For example, 65300 gets the
    ''' generic internal-error message and returns 2, and any unlisted code at or below 65280
    ''' returns 2 silently.
    ''' </summary>
    Public Function controle_erreur_lecture_cps(ByVal code As Integer) As Short
        Select Case code
            Case 0 'Declarat.FISISV_OK
                controle_erreur_lecture_cps = 0
            Case 4, 8
                MsgBox("Une autre application utilise le lecteur de carte, impossible de l'utiliser.")
                controle_erreur_lecture_cps = 1
            Case 8
                MsgBox("Une autre application utilise le lecteur de carte, impossible de l'utiliser.")
                controle_erreur_lecture_cps = 1
            Case 64 'Declarat.FISISV_PT_ABANDON_LECTEUR
                MsgBox("Echange abandonné par le lecteur. Le lecteur a été réinitialisé.")
                controle_erreur_lecture_cps = 1
            Case 512 'Declarat.FISISV_ERR_PROTOCOLE
                MsgBox("Erreur de protocole pendant un échange avec le lecteur.")
                controle_erreur_lecture_cps = 1
            Case 1024 'Declarat.FISISV_PT_LECTEUR_MUET
                MsgBox("Le lecteur de cartes SESAM-Vitale ne répond pas.")
                controle_erreur_lecture_cps = 1
            Case 2048 'Declarat.FISISV_PT_DEJA_OUVERT
                MsgBox("Ouverture de session lecteur impossible : une session liant la ressource à une autre application est déjà ouverte par la même fonction.")
                controle_erreur_lecture_cps = 1
            Case 32776 'Declarat.FISISV_ERR_ETAT_APPLI
                MsgBox("Ouverture de session lecteur impossible : le GALSS ou le PSS n'est pas correctement initialisé.")
                controle_erreur_lecture_cps = 1
            Case 36863
                MsgBox("Fonctionnalités du GALSS inaccessibles.")
                controle_erreur_lecture_cps = 1
            Case 61441 'Declarat.FISISV_SCR_NO_CARD
                MsgBox("Carte CPS absente" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez")
                controle_erreur_lecture_cps = 1
            Case 61488 'Declarat.FISISV_SCR_READ_ERR
                MsgBox("Erreur lecteur de cartes" & vbLf & vbCr & "Vérifier si la carte est bien introduite et recommencez")
                controle_erreur_lecture_cps = 2
            Case 61445 'Declarat.FISISV_ID_CARD_PULLED_OUT
                MsgBox("Carte retirée du lecteur" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez")
                controle_erreur_lecture_cps = 2
            Case 61442 'Declarat.FISISV_SCR_CARD_REVOKED
                MsgBox("Votre carte semble invalidée" & vbLf & vbCr & "Vérifiez-là avant de continuer" & vbCrLf & "Vérifiez également la date de votre lecteur SESAM-Vitale.")
                controle_erreur_lecture_cps = 1
            Case 61444 'Declarat.FISISV_SCR_CARD_REVERSED
                MsgBox("Votre carte est introduite à l'envers" & vbLf & vbCr & "ou bien elle est invalidée" & vbLf & vbCr & "Vérifiez-là avant de continuer")
                controle_erreur_lecture_cps = 1
            Case 61443 'Declarat.FISISV_SCR_CARD_UNSUPPORTED
                ' The unsupported-card code returns 3 without any message, so the caller clears
                ' the PIN and retries.
                controle_erreur_lecture_cps = 3
            Case 61474 'Declarat.FISISV_SCR_9FFF
                Dim reponse
                ' OK asks for another read (2), Cancel stops reading (1).
                reponse = MsgBox("Sécurisation d'une série de lots en cours" & vbLf & vbCr & "Attendez la fin de cette action et recommencez la lecture", vbOKCancel)
                If reponse = vbCancel Then
                    controle_erreur_lecture_cps = 1
                Else
                    controle_erreur_lecture_cps = 2
                End If
            Case 61489 'Declarat.FISISV_SCR_NO_PIN_ALLOWED
                MsgBox("Délai de saisie du code porteur dépassé" & vbLf & vbCr & "Vous avez deux minutes pour saisir ce code.")
                controle_erreur_lecture_cps = 3
            Case 61489 'Declarat.FISISV_SCR_OS_9000
                MsgBox("Message du lecteur incohérent" & vbLf & vbCr & "Eteignez le lecteur puis mettez-le sous tension, et attendez le message ATTENTE ORDRE")
                controle_erreur_lecture_cps = 2
            Case 61697 'Declarat.FISISV_APPEL_CFG
                MsgBox("Nom de ressource inexistant dans le fichier de configuration" & vbLf & vbCr & "Verifiez votre configuration ou appelez votre installateur")
                controle_erreur_lecture_cps = 4
            Case 61695 'Declarat.FISISV_ALLOC
                MsgBox("Message du lecteur incohérent.")
                controle_erreur_lecture_cps = 2
            Case 63488 'Declarat.FISISV_ERR_B_NULL_POINTEUR
                MsgBox("Zone de mémoire non allouée" & vbLf & vbCr & "Appelez votre distributeur TRANSCAM")
                controle_erreur_lecture_cps = 1
            Case 63489 'Declarat.FISISV_ERR_ALLOCATION
                MsgBox("Erreur d'allocation de la zone de mémoire en sortie" & vbLf & vbCr & "Fermez toutes les applications inutiles avant de continuer")
                controle_erreur_lecture_cps = 2
            Case 63490 'Declarat.FISISV_ERR_FORMAT_PARAM_ENTREE
                MsgBox("Format d'un paramètre d'entree incorrect" & vbLf & vbCr & "Appelez votre distributeur TRANSCAM")
                controle_erreur_lecture_cps = 1
            Case 65280 'Declarat.FISISV_SCR_RESERVE
                MsgBox("Le lecteur de carte est en mode sécurisation des lots" & vbLf & vbCr & "Attendez la fin de cette action et recommencez la lecture")
                controle_erreur_lecture_cps = 2
            Case 65313 ' Declarat.FISISV_SCR_UNKNOWN_CARD , Carte cps non identifiée :
                MsgBox("Code de la carte CPS non identifié, relisez la carte CPS")
                controle_erreur_lecture_cps = 1
            Case 65535 ' Declarat.FISISV_LOSS_LINK
                MsgBox("Erreur interne aux services SESAM-VITALE")
                controle_erreur_lecture_cps = 4
            Case Is > 65280
                MsgBox("Erreur interne aux services SESAM-VITALE" & vbLf & vbCr & "Appelez votre distributeur TRANSCAM")
                controle_erreur_lecture_cps = 2
            Case Else
                controle_erreur_lecture_cps = 2
        End Select
    End Function

    ''' <summary>
    ''' Polls the reader for the first card, retrying through label 100 and loading the card only
    ''' when it differs from the one already loaded. It also adjusts the interval of the calling
    ''' timer. The attempt counter covers every jump back to 100, so retries of every kind stop
    ''' after ten tries with the card marked absent.
    ''' </summary>
    Public Sub lire_carte_ps(ByRef contrtim As Timer)
        Dim retour As Integer
        Dim essai As Integer
        Dim rep As MsgBoxResult
        Dim Res
        Dim i As Integer
        If Declarat.pasdelecteur Then Exit Sub
        ' A visible btverso button is triggered before reading, and the guards on the next line
        ' are checked after it.
        If My.Forms.Formsoin.btverso.Visible = True Then Call btversoclick()
        If enlecturevit Or enlecturecps Or Declarat.pasdelecteur Then Exit Sub
100:
        essai = essai + 1
        If essai > 10 Then
            cpspresente = 0
            enlecturecps = 0
            Exit Sub
        End If
        enlecturecps = True
        moderemplacement = 0 'ne pas prendre en compte la curiosité ! (gestion des remplacements)
        tb = Space(64000)
        ' Redirection de la lecture vers la lecture carte depuis le SIS
        retour = Fisisv32.FISISV_LireCartePS(G_resCPS, G_resVitale, Declarat.codepin)
        If retour = 0 Then
            lireCartePS(G_resCPS, G_resVitale, Declarat.codepin)
        End If

        ' Code 1024 is retried at once without a message, still counting toward the ten attempts.
        If retour = 1024 Then
            Application.DoEvents()
            Log("Erreur 1024 sur FISISV_LireCartePS")
            GoTo 100
        End If
        Call TrapError(retour)
        ' This initialisation failure ends the whole process with End after releasing the reader
        ' resources, so nothing after this point runs.
        If retour = 62976 Then
            MsgBox("Erreur d'initialisation de la bibliothèque SSV : impossible de continuer" & vbCrLf & "Vérifiez votre configuration (dossier c:\program files\sesam) et " & vbCrLf & "Vérifiez le contenu du fichier sesam.ini")
            Call Fisisv32.LibererResourcesAvantFermeture()
            End
        End If
        If retour = 61441 And pasdemessagecpsnonpresente Then
            Res = 1
        Else
            Res = controle_erreur_lecture_cps(retour)
        End If
        Select Case Res ' 1= annulation ; 2= réitération de la lecture ; 3=demande de carte et recommencer ; 4=carte incompatible on s'arrete
            Case 1 'annulation par l'utilisateur'
                enlecturecps = 0
                cpspresente = False
                Exit Sub
            Case 2
                ' A busy wait of a thousand DoEvents calls gives the reader a short pause before
                ' the retry.
                For i = 1 To 1000
                    Application.DoEvents()
                Next
                GoTo 100
            Case 3
                ' Resets the stored PIN to a single NUL character before reading again.
                Declarat.codepin = Chr(0)
                GoTo 100
            Case 4
                ' On No the resources are released and the application ends; on Yes the read
                ' starts over and the attempt counter keeps counting.
                rep = MsgBox("Voulez-vous réessayer ?", vbYesNo)
                If rep = vbYes Then
                    GoTo 100
                Else
                    Call Fisisv32.LibererResourcesAvantFermeture()
                    End
                End If
            Case Else
        End Select
        If retour = 0 Then
            contrtim.Interval = timerlongcps
            tb = Space(64000)
            ' Block 0 is the identity block, and FISISV_RecupStruct returns 1 for it; any other
            ' value means the identity block could not be fetched.
            ret = Fisisv32.FISISV_RecupStruct(0, tb, 64000)
            Call TrapError(ret)
            If ret = 1 Then
                bloc1cps = SSVBuffer2Bloc(tb)
                ' Blocks with four fields or fewer are rejected before the name field is read.
                If bloc1cps.FieldsCount > 4 Then
                    ' nomcps holds the name already passed through ucasejc by controle_carte_cps,
                    ' so the raw name read here is normalised the same way before comparing; the
                    ' same card re-read on each tick causes no reload and keeps the chosen
                    ' situation.
                    If ucasejc(bloc1cps.Fields(CPS_NOM)) <> nomcps Or cpspresente = 0 Then
                        Call charger_carte_ps()
                    End If
                Else
                    MsgBox("carte bizarre.")
                End If
            Else
                contrtim.Interval = timercourtcps
            End If
        Else
            Call enleve_cps()
            contrtim.Interval = timercourtcps
        End If
        ' Cleared on every path that reaches the end so that the next timer tick can read again.
        enlecturecps = 0
    End Sub
    ''' <summary>
    ''' Marks the card as absent and unchecks fsevalid; situec is kept when cpsmanuelle is set, so a
    ''' manually entered card keeps its situation.
    ''' </summary>
    Public Sub enleve_cps()
        cpspresente = 0
        If Not cpsmanuelle Then
            situec = 0
        End If
        My.Forms.Formsoin.fsevalid.CheckState = CheckState.Unchecked
    End Sub
    ''' <summary>
    ''' Fetches situation blocks 1 to 5; FISISV_RecupStruct returns 2 for a situation and a negative
    ''' value once there are no more. With one situation the card is loaded at once; with none,
    ''' identtableprat is set to 0; with two or more, choixsitucps lets the user pick. For example,
    ''' a card with two situations fills slots 1 and 2, block 3 returns a negative value, indbcps
    ''' ends at 3, and the dialog is shown.
    ''' </summary>
    Public Sub charger_carte_ps()
        Dim idfac As Short
        Dim t
        indbcps = 1
        Do
            tb = Space(64000)
            ret = Fisisv32.FISISV_RecupStruct(indbcps, tb, 64000)
            Call TrapError(ret)
            ' Any other non-negative return only shows a message; the index still advances, so
            ' that slot keeps whatever it held before.
            If ret = 2 Then 'une situtation
                situcps(indbcps) = SSVBuffer2Bloc(tb)
                ' Each situation is normalised as soon as it is parsed, because the replacement
                ' and health-centre tests compare its fields as exact padded strings.
                Call controle_carte_cps(indbcps)
            ElseIf ret < 0 Then
                GoTo fincoeur
            Else
                MsgBox("bloc 2 retour différent ??")
            End If
            indbcps = indbcps + 1
        Loop Until indbcps > 5
fincoeur:
        If indbcps = 1 Then
            identtableprat = 0
        ElseIf indbcps < 3 Then
            ' Specialty "99" marks a replacement or health-centre card, which is resolved through
            ' cpsremplacantouCS; a negative result rejects the card and clears the situation.
            If situcps(1).Fields(CPS_CODE_SPECIALITE) = "99" Then
                idfac = 1
                If cpsremplacantouCS(idfac) < 0 Then
                    identtableprat = 0
                    MsgBox("Cette carte ne peut être utilisée actuellement")
                    Call enleve_cps()
                    Exit Sub
                End If
            ElseIf modecentredesante Then
                identtableprat = 0
                MsgBox("Mode CENTRE de SANTE : TransCAM n'accepte que les cartes centre de santé dans ce mode.")
                Call enleve_cps()
                Exit Sub
            End If
            If verifspecialitevalide(Val(situcps(1).Fields(CPS_CODE_SPECIALITE))) = False Then
                identtableprat = 0
                Exit Sub
            End If
            cpspresente = True
            ' Waits, while pumping events, until loginec is cleared before switching to the new
            ' card.
            Do While loginec
                Application.DoEvents()
            Loop
            situec = 1

            nomcps = bloc1cps.Fields(CPS_NOM)

            ' The specialty type is computed before SP_Init, and the loaders that follow all read
            ' situcps(situec), so situec must be set to 1 first.
            typps = dettypps(situcps(situec).Fields(CPS_CODE_SPECIALITE)) 'pour init sp_mod.bas
            Call SPrest.SP_Init(bdd, Val(situcps(situec).Fields(CPS_CODE_SPECIALITE)), 3, 3)
            Call enregcps(situec)
            Call chargementprestanuitferie()
            Call chargementcaissepraticien()
            Call ChargementOptionsPraticien()
            Call detlibspe()
            Call chargermutuellesspecialite()
            ' The last card name is written to section general, key lastcps of the tcecini file;
            ' the return value is not checked.
            t = WritePrivateProfileString("general", "lastcps", bloc1cps.Fields(CPS_NOM), tcecini)
            Call donfds.initparfds()
            donfds.initfds()
            donfds.chdonfds()
        Else
            ' With two or more situations, the choice and the loading that follows are left to
            ' choixsitucps.
            My.Forms.choixsitucps.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when the situation is accepted as a health-centre or replacement card, and -1
    ''' otherwise. Both tests need specialty "99", tariff zone "99", convention "9" and IK zone
    ''' "09", the padded forms produced by controle_carte_cps (a raw IK zone "9" becomes "09"). A
    ''' health centre also needs "0" as the third character of the billing identifier, no replaced
    ''' identifier and a non-empty name. A card that fails only those extra checks falls through to
    ''' the replacement test below.
    ''' </summary>
    Public Function cpsremplacantouCS(ByRef situation As Short) As Integer
        cpsremplacantouCS = -1
        If situcps(situation).Fields(CPS_CODE_SPECIALITE) = "99" Then
            If situcps(situation).Fields(CPS_ZONE_TARIFAIRE) = "99" Then
                If situcps(situation).Fields(CPS_CODE_CONVENTION) = "9" Then
                    If situcps(situation).Fields(CPS_ZONE_IK) = "09" Then
                        If Mid(situcps(situation).Fields(CPS_IDENT_FACTURATION), 3, 1) = "0" And Trim(situcps(situation).Fields(CPS_IDENT_REMPLACE)) = "" Then
                            If bloc1cps.Fields(CPS_NOM) <> "" Then
                                ' A health-centre card is only accepted in health-centre mode;
                                ' outside it the card is refused after the message, without trying
                                ' the replacement path.
                                If modecentredesante Then
                                    If charge_cps_CS(situation) < 0 Then
                                        Exit Function
                                    Else
                                        cpsremplacantouCS = 1
                                        Exit Function
                                    End If
                                Else
                                    MsgBox("Carte de Professionnel CENTRE DE SANTE. TransCAM n'est pas configuré pour accepter votre carte")
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If situcps(situation).Fields(CPS_CODE_SPECIALITE) = "99" Then
            If situcps(situation).Fields(CPS_ZONE_TARIFAIRE) = "99" Then
                If situcps(situation).Fields(CPS_CODE_CONVENTION) = "9" Then
                    If situcps(situation).Fields(CPS_ZONE_IK) = "09" Then
                        ' charge_cps_remp returns 0 on success, so any non-negative value is
                        ' reported as 1.
                        If charge_cps_remp(situation) < 0 Then
                            Exit Function
                        Else
                            cpsremplacantouCS = 1
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks whether today is allowed by a replacement criterion string. Its first seven
    ''' characters are day flags for Monday to Sunday, where "O" means allowed. A 23-character
    ''' string adds a start and an end date, each written as year (4 digits), month (2) and day (2),
    ''' at positions 8 and 16. An empty string or one shorter than seven characters allows every
    ''' day, and a length other than 7 or 23 ignores the dates.
    ''' </summary>
    Function remplacementautoriseunjour(ByVal critremp As String) As Boolean
        Dim dateokdebut, dateokfin As Date
        'par defaut aujourd'hui n'est pas possible
        remplacementautoriseunjour = False
        If critremp = "" Or Len(critremp) < 7 Then
            'aucune date, aucun jour pas de critere remplacement
            'ou date aucun jour on prend en compte ...
            remplacementautoriseunjour = True
        Else
            If Len(critremp) = 7 Then
                'aucune info sur les dates on prend date depart 01/01/2000 et date fin 31/12/3999
                dateokdebut = "01/01/2000"
                dateokfin = "31/12/3999"
            ElseIf Len(critremp) = 23 Then
                'on a aussi une date /il faut la recuperer
                'il ne faut pas tenir compte de ce jour si le critere date est non respecté
                dateokdebut = Mid(critremp, 14, 2) & "/" & Mid(critremp, 12, 2) & "/" & Mid(critremp, 8, 4)
                dateokfin = Mid(critremp, 22, 2) & "/" & Mid(critremp, 20, 2) & "/" & Mid(critremp, 16, 4)
            Else
                'aucune info sur les dates on prend date depart 01/01/2000 et date fin 31/12/3999
                dateokdebut = "01/01/2000"
                dateokfin = "31/12/3999"
            End If
            'pour le critere jour de la semaine on est au minimum ici avec une chaine de 7 caracteres
            Dim rsdatehealth As Date
            rsdatehealth = Now
            Dim jour_courant As Integer
            jour_courant = rsdatehealth.DayOfWeek
            If jour_courant = 0 Then jour_courant = 7

            ' DayOfWeek gives 1 for Monday through 6 for Saturday, and that value is used directly
            ' as the position in the day flags; Sunday (0) takes position 7.
            If Mid(critremp, jour_courant, 1) <> "O" Then
                Exit Function
            End If
            ' The start date has no time part and is compared with Now, so the first day itself is
            ' allowed; the end date is compared with today's date, so the last day is allowed too.
            If Now < dateokdebut Then
                Exit Function
            End If
            If Now.Date > dateokfin Then
                Exit Function
            End If
            remplacementautoriseunjour = True
        End If
    End Function
    ''' <summary>
    ''' Counts the rows of rs whose datesremplacement criterion allows today; a row whose check
    ''' throws, for example on an unparsable date, is counted as allowed. The caller must pass a
    ''' non-empty recordset, because MoveFirst fails on an empty one. The recordset is rewound at
    ''' the end so that the caller sees it from its first row.
    ''' </summary>
    Function remplacementsautorisecejour(ByVal rs As DAO.Recordset) As Integer
        Dim crit As String
        remplacementsautorisecejour = 0
        'on cherche si parmi les criteres de remplacement il y a la journée qui convient
        rs.MoveFirst()
        Do While Not rs.EOF
            Try
                crit = videsinull(rs.Fields("datesremplacement"))
                If remplacementautoriseunjour(crit) = True Then remplacementsautorisecejour = remplacementsautorisecejour + 1
            Catch ex As Exception
                remplacementsautorisecejour = remplacementsautorisecejour + 1
            End Try
            rs.MoveNext()
        Loop
        rs.MoveFirst()
    End Function
    ''' <summary>
    ''' Looks up the remplacant rows for this card, checks that today's rules allow at least one of
    ''' them, lets the user pick a replaced practitioner and then copies that practitioner's billing
    ''' data into the card's situation. Returns 0 only when every step succeeds and -1 otherwise;
    ''' all the information shown or kept comes from the module-level rs and bloc1cps.
    ''' </summary>
    Function charge_cps_remp(ByRef situation) As Integer
        'la carte est un remplaçant
        'zone tarifaire 99
        'convention 9
        'zone ik = 9
        'prealablement on aura le choix des identifiants facturation
        'puis on aura le choix du remplacé en cliquant sur la situation on doit renseigner l'identfac et cléidentfac du remplaçant
        Dim sqlstr As String
        charge_cps_remp = -1

        ' A row matches if identremplacant equals any of these: the national number plus its key,
        ' the national number alone, the situation's billing identifier plus its key, or the
        ' replaced identifier plus its key. It must also be declared for this situation index.
        sqlstr = "SELECT  * From remplacant WHERE (identremplacant='" & Replace(Trim(bloc1cps.Fields(CPS_NUMERO_IDENT)), "'", "''") & Replace(Trim(bloc1cps.Fields(CPS_CLE_IDENT)), "'", "''") & "' or identremplacant='" & Replace(Trim(bloc1cps.Fields(CPS_NUMERO_IDENT)), "'", "''") & "' or identremplacant='" & Replace(Trim(situcps(situation).Fields(CPS_IDENT_FACTURATION) + situcps(situation).Fields(CPS_CLE_IDENT_FACTURATION)), "'", "''") & "' or identremplacant='" & Replace(Trim(situcps(situation).Fields(CPS_IDENT_REMPLACE) + situcps(situation).Fields(CPS_CLE_IDENT_REMPLACE)), "'", "''") & "') and situationremplacant=" & Trim(Str(situation)) & " order by situationremplace"
        rs = bdd.OpenRecordset(sqlstr)
        If rs.EOF Then
            ' The national number is shown without its last character, followed by the key on its
            ' own line.
            MsgBox("Votre situation de remplaçant doit être définie dans TransCAM : " & vbNewLine & vbNewLine & "Identification nationale : " & Mid(Trim(bloc1cps.Fields(CPS_NUMERO_IDENT)), 1, Len(Trim(bloc1cps.Fields(CPS_NUMERO_IDENT))) - 1) & vbNewLine & "Clé de l'identification nationale : " & bloc1cps.Fields(CPS_CLE_IDENT) & vbNewLine & vbNewLine & "Identification de facturation : " & situcps(situation).Fields(CPS_IDENT_FACTURATION) & vbNewLine & "Clé de l'identification de facturation : " & situcps(situation).Fields(CPS_CLE_IDENT_FACTURATION) & vbNewLine & "Nom du remplacant : " & bloc1cps.Fields(CPS_NOM) & vbNewLine & "Prénom du remplacant : " & bloc1cps.Fields(CPS_PRENOM) & vbNewLine, MsgBoxStyle.Exclamation, "TransCAM")
        Else
            If remplacementsautorisecejour(rs) = 0 Then
                MsgBox("Votre situation de remplaçant est définie dans TransCAM : " & vbNewLine & vbNewLine & "Mais le remplacement n'est pas possible aujourd'hui selon les règles définies par le remplacé", MsgBoxStyle.Exclamation, "TransCAM")
            Else
                My.Forms.choixremplace.ShowDialog()
                If moderemplacement = -99 Then
                    moderemplacement = 0
                Else
                    ' The row that is current on rs when choixremplace closes supplies the
                    ' replaced billing identifier and IdPS for the praticien lookup.
                    sqlstr = "SELECT  * From praticien WHERE noidentfac='" & Replace(Trim(rs.Fields("identremplace").Value), "'", "''") & "' and idps=" & Trim(rs.Fields("IdPS").Value)
                    rs.Close()
                    rs = Nothing
                    rs = bdd.OpenRecordset(sqlstr)
                    If rs.EOF Then
                        MsgBox("Impossible de trouver les informations correspondant à la situation de facturation du remplacé")
                    Else
                        ' From here the situation carries the replaced practitioner's tariff zone,
                        ' convention, IK zone, specialty, approvals and structure, while the
                        ' billing identifier and key stay the card's own; they are saved next as
                        ' identremplacant and cleidentremplacant.
                        situcps(situation).Fields(CPS_ZONE_TARIFAIRE) = rs.Fields("zonetarifaire").Value
                        situcps(situation).Fields(CPS_CODE_CONVENTION) = rs.Fields("codconventionnel").Value
                        situcps(situation).Fields(CPS_ZONE_IK) = rs.Fields("zoneik").Value
                        situcps(situation).Fields(CPS_AGREMENT1) = rs.Fields("agrement1").Value
                        situcps(situation).Fields(CPS_CODE_SPECIALITE) = rs.Fields("specialite").Value
                        situcps(situation).Fields(CPS_TYPE_IDENT_STRUCTURE) = videsinull(rs.Fields("typidentstruc"))
                        situcps(situation).Fields(CPS_IDENT_STRUCTURE) = videsinull(rs.Fields("noidentstruc"))
                        situcps(situation).Fields(CPS_CLE_IDENT_STRUCTURE) = videsinull(rs.Fields("cleidentstruc"))
                        situcps(situation).Fields(CPS_RAISON_SOCIALE_STRUCTURE) = videsinull(rs.Fields("raisonsocstruc"))
                        identremplace = rs.Fields("noidentfac").Value
                        cleidentremplace = rs.Fields("cleidentfac").Value
                        moderemplacement = 1
                        charge_cps_remp = 0
                        identremplacant = situcps(situation).Fields(CPS_IDENT_FACTURATION)
                        cleidentremplacant = situcps(situation).Fields(CPS_CLE_IDENT_FACTURATION)
                        situcps(situation).Fields(CPS_AGREMENT2) = videsinull(rs.Fields("agrement2"))
                        situcps(situation).Fields(CPS_AGREMENT3) = videsinull(rs.Fields("agrement3"))
                        nomremplacant = bloc1cps.Fields(CPS_NOM)
                        prenomremplacant = bloc1cps.Fields(CPS_PRENOM)
                        nomremplace = rs.Fields("nomps").Value
                        prenomremplace = rs.Fields("prenomps").Value
                        nosituremplace = rs.Fields("numerosituation").Value
                        rs.Close()
                        rs = Nothing
                    End If
                End If
            End If
        End If
        ' Closes rs on the paths that did not close it above (no row, day not allowed, dialog
        ' cancelled, replaced practitioner not found).
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
    End Function
    ''' <summary>
    ''' Finds the practitioner row that matches the situation's billing identifier and the card's
    ''' normalised name and first name, checks its zones and convention, and copies them into the
    ''' situation. On success it switches on health-centre mode and returns 0; every other path
    ''' leaves -1.
    ''' </summary>
    Public Function charge_cps_CS(ByRef situation As Object) As Integer
        'Test la carte dans la base TransCAM
        'centres de santé
        'le criterejour remplacement ne sert à rien puisque c'est du centre de santé ...

        Dim sqlstr As String
        charge_cps_CS = -1
        sqlstr = "SELECT  * From praticien WHERE noidentfac='" & Replace(situcps(situation).Fields(CPS_IDENT_FACTURATION), "'", "''") & "' and nomps='" & Replace(bloc1cps.Fields(CPS_NOM), "'", "''") & "' and prenomps='" & Replace(bloc1cps.Fields(CPS_PRENOM), "'", "''") & "'"
        rs = bdd.OpenRecordset(sqlstr)
        If rs.EOF Then
            MsgBox("Impossible de trouver les informations correspondant à la situation de facturation de ce Centre de Santé : " & vbNewLine & vbNewLine & "Identification de facturation : " & situcps(situation).Fields(CPS_IDENT_FACTURATION) & vbNewLine & "Clé de l'identification de facturation : " & situcps(situation).Fields(CPS_CLE_IDENT_FACTURATION) & vbNewLine & "Nom du praticien : " & bloc1cps.Fields(CPS_NOM) & vbNewLine & "Prénom du praticien : " & bloc1cps.Fields(CPS_PRENOM) & vbNewLine & vbNewLine & "Vous devez définir ce praticien dans TransCAM avant d'utiliser cette carte.", MsgBoxStyle.Exclamation, "TransCAM")

        Else
            ' RecordCount is only complete after moving to the last record; when more than one row
            ' matches, nothing is applied and the result stays -1.
            rs.MoveLast(0)
            If rs.RecordCount > 1 Then ' on a lu une carte de centre de santé, non en fait le ps a en face de son numero d'identifiant (numero identifiant facturation) des identifiants comme situation complémentaires. On doit prendre le dernier !
            Else
                ' Specialties 21, 24 and 19 need tariff zone 10 or 20, type A needs 10, 20 or 30,
                ' and type R needs 10, 11, 20 or 22; types H and B get no zone check. For example,
                ' specialty 25 (type A) with zone 30 passes, while specialty 24 with zone 30 is
                ' refused.
                If rs.Fields("specialite").Value = 21 Or rs.Fields("specialite").Value = 24 Or rs.Fields("specialite").Value = 19 Then
                    If rs.Fields("zonetarifaire").Value <> 10 And rs.Fields("zonetarifaire").Value <> 20 Then
                        MsgBox("Zone tarifaire invalide pour cette spécialité")
                        rs.Close()
                        Exit Function
                    End If
                Else
                    If dettypps(rs.Fields("specialite").Value) = "A" Then
                        If rs.Fields("zonetarifaire").Value <> 10 And rs.Fields("zonetarifaire").Value <> 20 And rs.Fields("zonetarifaire").Value <> 30 Then
                            MsgBox("Zone tarifaire invalide pour cette spécialité")
                            rs.Close()
                            Exit Function
                        End If
                    ElseIf dettypps(rs.Fields("specialite").Value) = "R" Then
                        If rs.Fields("zonetarifaire").Value <> 10 And rs.Fields("zonetarifaire").Value <> 11 And rs.Fields("zonetarifaire").Value <> 20 And rs.Fields("zonetarifaire").Value <> 22 Then
                            MsgBox("Zone tarifaire invalide pour cette spécialité")
                            rs.Close()
                            Exit Function
                        End If
                    End If
                End If
                ' Only IK zones 0, 1 and 2 are accepted.
                If rs.Fields("zoneik").Value <> 0 And rs.Fields("zoneik").Value <> 1 And rs.Fields("zoneik").Value <> 2 Then
                    MsgBox("Zone IK invalide")
                    rs.Close()
                    Exit Function
                End If
                If Trim(rs.Fields("codconventionnel").Value) <> "1" Then
                    MsgBox("Le code conventionnel " & rs.Fields("codconventionnel").Value & " est invalide pour un Centre de Santé : seule la valeur 1 est acceptée")
                    rs.Close()
                    Exit Function
                End If
                situcps(situation).Fields(CPS_ZONE_TARIFAIRE) = rs.Fields("zonetarifaire").Value
                situcps(situation).Fields(CPS_CODE_CONVENTION) = rs.Fields("codconventionnel").Value
                situcps(situation).Fields(CPS_ZONE_IK) = rs.Fields("zoneik").Value
                situcps(situation).Fields(CPS_AGREMENT1) = rs.Fields("agrement1").Value
                situcps(situation).Fields(CPS_CODE_SPECIALITE) = rs.Fields("specialite").Value
                modecentredesante = True
                charge_cps_CS = 0
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Normalises the card name and first name and the situation's company name through ucasejc,
    ''' and pads the numeric fields. The tariff zone and IK zone get two digits, the convention and
    ''' first approval one digit, and non-numeric values become zeros. For example, a zone " 9"
    ''' gives "09". The exact string tests in cpsremplacantouCS depend on this padding.
    ''' </summary>
    Public Sub controle_carte_cps(ByRef cpsind As Integer)
        'enlever les caracteres bizarres des differents champs
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        bloc1cps.Fields(CPS_NOM) = ucasejc(bloc1cps.Fields(CPS_NOM))
        bloc1cps.Fields(CPS_PRENOM) = ucasejc(bloc1cps.Fields(CPS_PRENOM))
        situcps(cpsind).Fields(CPS_RAISON_SOCIALE_STRUCTURE) = ucasejc(situcps(cpsind).Fields(CPS_RAISON_SOCIALE_STRUCTURE))
        If IsNumeric(situcps(cpsind).Fields(CPS_ZONE_TARIFAIRE)) Then
            situcps(cpsind).Fields(CPS_ZONE_TARIFAIRE) = VB6.Format(Val(situcps(cpsind).Fields(CPS_ZONE_TARIFAIRE)), "00")
        Else
            situcps(cpsind).Fields(CPS_ZONE_TARIFAIRE) = "00"
        End If
        If IsNumeric(situcps(cpsind).Fields(CPS_CODE_CONVENTION)) Then
            situcps(cpsind).Fields(CPS_CODE_CONVENTION) = VB6.Format(Val(situcps(cpsind).Fields(CPS_CODE_CONVENTION)), "0")
        Else
            situcps(cpsind).Fields(CPS_CODE_CONVENTION) = "0"
        End If
        If IsNumeric(situcps(cpsind).Fields(CPS_ZONE_IK)) Then
            situcps(cpsind).Fields(CPS_ZONE_IK) = VB6.Format(Val(situcps(cpsind).Fields(CPS_ZONE_IK)), "00")
        Else
            situcps(cpsind).Fields(CPS_ZONE_IK) = "00"
        End If
        If IsNumeric(situcps(cpsind).Fields(CPS_AGREMENT1)) Then
            situcps(cpsind).Fields(CPS_AGREMENT1) = VB6.Format(Val(situcps(cpsind).Fields(CPS_AGREMENT1)), "0")
        Else
            situcps(cpsind).Fields(CPS_AGREMENT1) = "0"
        End If
    End Sub
    ''' <summary>
    ''' Shows a message only for negative return codes other than -4; positive values such as the
    ''' block types 1 and 2 pass silently.
    ''' </summary>
    Public Sub TrapError(ByRef l As Integer)
        If l < 0 And l <> -4 Then
            MsgBox("La fonction a renvoyé la valeur " & l)
        End If
    End Sub
    ''' <summary>
    ''' Loads the current specialty's label and sets psconcerneparcours to the opposite of its
    ''' excluparc column; a missing specialty row gives an empty label and not concerned.
    ''' </summary>
    Public Sub detlibspe()
        Dim sqlspe
        sqlspe = "select libelle, excluparc from specialites where code= " & Trim(Str(CDbl(situcps(situec).Fields(CPS_CODE_SPECIALITE)))) & ""
        snapspe = bdd.OpenRecordset(sqlspe, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (snapspe.EOF And snapspe.BOF) Then
            libspe = snapspe.Fields("libelle").Value
            psconcerneparcours = Not (snapspe.Fields("excluparc").Value)
        Else
            psconcerneparcours = False
            libspe = ""
        End If
        snapspe.Close()
    End Sub
    ''' <summary>
    ''' Maps a specialty code to a type letter: 50 gives H, 24 to 29 give A, 38 to 40 give B, and
    ''' every other code gives R. For example, 37 gives R and 38 gives B; the explicit R list and
    ''' Case Else give the same result.
    ''' </summary>
    Function dettypps(ByVal specia As Short) As String
        If IsNumeric(specia) Then
            Select Case specia
                Case 50
                    dettypps = "H"

                Case 24 To 29
                    dettypps = "A"

                Case 38 To 40
                    dettypps = "B"

                Case 30, 32 To 37, 41, 43 To 49
                    dettypps = "R"

                Case Else
                    dettypps = "R"
            End Select
        Else
            dettypps = ""
        End If
    End Function
    ''' <summary>
    ''' Keeps asking for a card until the one inserted has the national number recorded in praticien
    ''' for the billing identifier (the first eight characters of codecps). Returns True (-1 as a
    ''' Short) on a match, and 0 if the identifier is unknown or the user cancels. The loop ends
    ''' only on a match or on Cancel.
    ''' </summary>
    Public Function InsererCPS(ByRef codecps, ByRef nomprat) As Short
        Dim resfunction As Integer
        Dim noidentnat
        Dim sqlins As String
        Dim tbcal As New Compatibility.VB6.FixedLengthString(32000)
        Dim tb As New Compatibility.VB6.FixedLengthString(32000)

        Dim F As Short
        Dim retlect As Integer
        Dim reslect As Integer

        Dim out As Short
        Dim snapidnat As DAO.Recordset
        Dim bloccps As SSVBloc
        Dim nocps As String
        sqlins = "SELECT DISTINCTROW praticien.noidentnat, praticien.cleidentnat From praticien WHERE (((praticien.noidentfac)='" & Replace(Left(codecps, 8), "'", "''") & "'));"

        snapidnat = bdd.OpenRecordset(sqlins)
        If snapidnat.EOF Then
            'on a pas trouvé l'identifiant CPS correspondant
            MsgBox("Impossible de trouver le numéro de CPS correspondant à la situation de facturation '" & codecps & "'. Les télétransmissions pour cette situation ne seront pas effectuées.", MsgBoxStyle.Exclamation, "TransCAM")
            InsererCPS = 0
        Else
            noidentnat = snapidnat.Fields("noidentnat").Value
            snapidnat.Close()
            out = -1
            InsererCPS = 0
            Dim pin As Object = Declarat.codepin
            Do
                ' faire un choix interactif insérer CPS numéro xxxx
                resfunction = Fisisv32.FISISV_LireCartePS(G_resCPS, G_resVitale, CStr(pin))
                If resfunction = 0 Then lireCartePS(G_resCPS, G_resVitale, CStr(pin))
                Application.DoEvents()

                tb.Value = Space(32000)
                retlect = Fisisv32.FISISV_RecupStruct(0, tb.Value, 32000)
                reslect = Fisisv32.FISISV_RecupStruct(1, tbcal.Value, 32000)

                ' Both the identity block (return 1) and the first situation (return 2) must be
                ' readable; otherwise the number is treated as empty and the PIN is cleared for
                ' the next attempt.
                If retlect = 1 And reslect = 2 Then
                    bloccps = SSVBuffer2Bloc(tb.Value)
                    nocps = bloccps.Fields(2)
                Else
                    nocps = ""
                    pin = Chr(0)
                End If
                ' Under Option Compare Text this comparison ignores case.
                If nocps = noidentnat Then
                    out = 0
                    InsererCPS = True
                Else

                    ' The default cursor is restored during the prompt and the wait cursor is
                    ' shown again afterwards.
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    F = MsgBox("Insérez la carte CPS numéro " & noidentnat & " (" & nomprat & ") et appuyez sur le bouton 'réessayer'", MsgBoxStyle.RetryCancel, "TransCAM")
                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    If F = vbCancel Then
                        out = 0
                        InsererCPS = 0
                    End If
                End If
            Loop While out = -1
        End If
    End Function
    ''' <summary>
    ''' Same insertion loop as InsererCPS, but it compares field 2 of the identity block directly
    ''' with the number given, with no database lookup, and returns True on a match or 0 on Cancel.
    ''' </summary>
    Public Function InsererCPS_v2(ByRef noadeli, ByRef nomprat) As Short
        'comme on se base sur le No de Carte on ne retournera pas NNNNNNNNA00 mais 00000100I01A0001
        'il faut donc se réferer au numéro identifiant facturation en position 1
        'pour la péremption à la date de fin de validité de la carte hors ici on ne le présente pas en clair donc on le lit lorsque l'on lit la carte
        Dim resfunction As Integer

        Dim tbcal As New Compatibility.VB6.FixedLengthString(32000)
        Dim tb As New Compatibility.VB6.FixedLengthString(32000)

        Dim F As Short
        Dim retlect As Integer
        Dim reslect As Integer

        Dim out As Short
        Dim bloccps As SSVBloc
        Dim nocps As String
        Dim adeli

        adeli = noadeli

        out = -1
        InsererCPS_v2 = 0
        Dim pin As Object = Declarat.codepin
        Do
            ' faire un choix interactif insérer CPS numéro xxxx
            resfunction = Fisisv32.FISISV_LireCartePS(G_resCPS, G_resVitale, CStr(pin))
            If resfunction = 0 Then lireCartePS(G_resCPS, G_resVitale, CStr(pin))
            Application.DoEvents()

            tb.Value = Space(32000)
            retlect = Fisisv32.FISISV_RecupStruct(0, tb.Value, 32000)
            reslect = Fisisv32.FISISV_RecupStruct(1, tbcal.Value, 32000)

            If retlect = 1 And reslect = 2 Then
                bloccps = SSVBuffer2Bloc(tb.Value)
                nocps = bloccps.Fields(2)
            Else
                nocps = ""
                pin = Chr(0)
            End If
            If nocps = adeli Then
                out = 0
                InsererCPS_v2 = True
            Else

                Cursor.Current = System.Windows.Forms.Cursors.Default
                F = MsgBox("Insérez la carte CPS numéro " & adeli & " (" & nomprat & ") et appuyez sur le bouton 'réessayer'", MsgBoxStyle.RetryCancel, "TransCAM")
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                If F = vbCancel Then
                    out = 0
                    InsererCPS_v2 = 0
                End If
            End If
        Loop While out = -1

    End Function
    ''' <summary>
    ''' Refuses specialties 38, 39, 40, 50, 30 and 51 with a message unless declare32.testCNDA is
    ''' set, in which case they are accepted after the message. Specialty 99 is always refused, and
    ''' any other code is accepted silently.
    ''' </summary>
    Function verifspecialitevalide(ByRef specialite) As Boolean
        verifspecialitevalide = True
        Select Case specialite
            Case 38, 39, 40, 50, 30, 51 ' certains agréments rendus, d'autres en cours
                If declare32.testCNDA Then
                    MsgBox("Le logiciel TransCAM n'est pas encore agréé pour votre spécialité" & vbLf & vbCr & "Vous ne pouvez pas utiliser cette carte CPS" & vbLf & vbCr & "Mais comme vous êtes le CNDA on accepte quand même")
                Else
                    MsgBox("Le logiciel TransCAM n'est pas encore agréé pour votre spécialité" & vbLf & vbCr & "Vous ne pouvez pas utiliser cette carte CPS")
                    verifspecialitevalide = False
                End If
        End Select
        If specialite = 99 Then
            MsgBox("Spécialité 99 : Vous etes soit remplacant soit Centre de santé mais vous ne devriez pas passer par là ... " & vbLf & vbCr & "Vous ne pouvez pas utiliser cette carte CPS")
            verifspecialitevalide = False
        End If

    End Function


    ''' <summary>
    ''' Setting nomcps2 to "####" makes the next read load the second card even when it is the same
    ''' card. The PIN dialog fcodepin2 is shown unless the codepinlecteur key of the ini file is 1.
    ''' </summary>
    Public Sub demande_lire_cps2()
        nomcps2 = "####"
        If Declarat.pasdelecteur Then
            MsgBox("Mais il n'y a pas de lecteur installé sur ce poste !")
        ElseIf enlecturevit Or enlecturecps Or Declarat.pasdelecteur Or enlecturecps2 Then
        Else
            codepinlecteur = GetPrivateProfileint("general", "codepinlecteur", 0, tcecini)
            If codepinlecteur <> 1 And Not Declarat.pasdelecteur Then
                My.Forms.fcodepin2.ShowDialog()
                My.Forms.fcodepin2 = Nothing
            End If
            Call lire_carte_ps2(fMainForm.Timercps2)
        End If
    End Sub
    ''' <summary>
    ''' Reads the second card, retrying through label 100 for at most ten attempts. A result of 2
    ''' retries at once, without any wait. A result of 4 takes Case Else, and because retour is then
    ''' non-zero the block fetch below is skipped.
    ''' </summary>
    Public Sub lire_carte_ps2(ByRef contrtim As Timer)
        Dim retour As Integer
        Dim Resultat
        Dim essai As Integer
        If Declarat.pasdelecteur Then Exit Sub
100:
        essai = essai + 1
        If essai > 10 Then
            enlecturecps2 = 0
            Exit Sub
        End If
        moderemplacement = 0 'ne pas prendre en compte la curiosité ! (gestion des remplacements)
        enlecturecps2 = True
        tb = Space(64000)
        ' Redirection de la lecture vers la lecture carte depuis le SIS
        retour = Fisisv32.FISISV_LireCartePS(G_resCPS2, G_resVitale, CStr(Declarat.codepin2))
        If retour = 0 Then
            lireCartePS(G_resCPS2, G_resVitale, CStr(Declarat.codepin2))
        End If

        Call TrapError(retour)
        Resultat = controle_erreur_lecture_cps(retour)
        Select Case Resultat ' 1= annulation ; 2= réitération de la lecture ; 3=demande de carte et recommencer ; 4=carte incompatible on s'arrete
            Case 1 'annulation par l'utilisateur'
                enlecturecps2 = 0
                Exit Sub
            Case 2
                GoTo 100
            Case 3
                Declarat.codepin2 = Chr(0)
                GoTo 100
            Case Else
        End Select
        If retour = 0 Then
            tb = Space(64000)
            ret = Fisisv32.FISISV_RecupStruct(0, tb, 64000)
            Call TrapError(ret)
            If ret = 1 Then
                bloc1cps2 = SSVBuffer2Bloc(tb)
                If bloc1cps2.FieldsCount > 4 Then
                    ' Field 5 is the name field, which is compared after ucasejc with the name
                    ' kept from the previous load.
                    If ucasejc(bloc1cps2.Fields(5)) <> nomcps2 Then
                        Call charger_carte_ps2()
                    End If
                Else
                    MsgBox("carte bizarre.")
                End If
            End If
        End If
        enlecturecps2 = 0
    End Sub
    ''' <summary>
    ''' Fetches up to five situations of the second card into situcps2, reusing the shared tb, ret
    ''' and indbcps. One situation is loaded directly through enregcps2, several go to
    ''' choixsitucps2, and none leaves everything unchanged.
    ''' </summary>
    Public Sub charger_carte_ps2()

        indbcps = 1
        Do
            tb = Space(64000)
            ret = Fisisv32.FISISV_RecupStruct(indbcps, tb, 64000)
            Call TrapError(ret)
            If ret = 2 Then 'une situtation
                situcps2(indbcps) = SSVBuffer2Bloc(tb)
                Call controle_carte_cps2(indbcps)
            ElseIf ret < 0 Then
                GoTo fincoeur2
            Else
                MsgBox("bloc 2 retour différent ??")
            End If

            indbcps = indbcps + 1
        Loop Until indbcps > 5
fincoeur2:

        If indbcps = 1 Then
        ElseIf indbcps < 3 Then
            situec2 = 1
            nomcps2 = bloc1cps2.Fields(5)
            Call enregcps2(situec2)
        Else
            My.Forms.choixsitucps2.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Reads the practitioner row for identtableprat, which must exist, and makes sure it has a
    ''' fund number. If it has none, the user is asked for one. The suggested default is "349" in
    ''' test or approval mode, otherwise the first two characters of the billing identifier plus "1"
    ''' (a billing identifier starting "75" suggests "751"). An invalid answer, including Cancel,
    ''' which returns an empty string, releases the reader resources and ends the application.
    ''' </summary>
    Public Sub chargementcaissepraticien()
        Dim sql As String
        Dim caisseprat As String
        Dim rs As DAO.Recordset
        Dim noidentcaisse As String

        sql = "select * from praticien where idps=" & identtableprat
        rs = bdd.OpenRecordset(sql)

        If RSStest Or encoursagrement Then
            noidentcaisse = "349" 'dans l'organsime vitale PTS interphase on rend la CNAMTS ?
        Else
            noidentcaisse = Left(rs.Fields("noidentfac").Value, 2) & "1"
        End If


        If NullDonneZero(rs.Fields("caisseexecutant")) = 0 Then
            caisseprat = InputBox("Pour continuer, TransCAM a besoin de votre" & vbCrLf & "numéro de Caisse Primaire d'Assurance Maladie." & vbCrLf & vbCrLf & "Ce numéro sera stocké dans vos paramètres et " & vbCrLf & "vous pourrez le modifier par la suite à l'aide" & vbCrLf & "de l'écran d'options de TransCAM.", "TransCAM", noidentcaisse)
            caisseprat = Trim(caisseprat)
            If Not ControleCaissePraticien(caisseprat) Then
                MsgBox("Le numéro de caisse CPAM indiqué n'est pas valide." & "TransCAM doit être arrêté...", MsgBoxStyle.Critical, "TransCAM")
                Call Fisisv32.LibererResourcesAvantFermeture()
                End
            Else
                rs.Edit()
                rs.Fields("caisseexecutant").Value = Val(caisseprat)
                rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
            End If
        End If
        CaisseExecutant = rs.Fields("caisseexecutant").Value
        rs.Close()
    End Sub
    ''' <summary>
    ''' Accepts exactly three characters that are numeric, not zero and free of "e". The "e" check
    ''' is needed because IsNumeric accepts exponent forms such as "1e2", which is also three
    ''' characters long; "031" passes and "000" fails.
    ''' </summary>
    Function ControleCaissePraticien(ByRef no As String) As Boolean
        'saisie interactive de la caisse primaire / regime
        If Not IsNumeric(no) Or Val(no) = 0 Or Len(no) <> 3 Or InStr(1, no, "e", vbTextCompare) <> 0 Then
            ControleCaissePraticien = False
        Else
            ControleCaissePraticien = True
        End If
    End Function
    ''' <summary>
    ''' Same normalisation as controle_carte_cps, applied to bloc1cps2 and situcps2; indexes 5, 6
    ''' and 7 are the name, first name and company name fields.
    ''' </summary>
    Public Sub controle_carte_cps2(ByRef cpsind As Integer)
        'enlever les caracteres bizarres des differents champs
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        bloc1cps2.Fields(5) = (ucasejc(bloc1cps2.Fields(5)))
        bloc1cps2.Fields(6) = (ucasejc(bloc1cps2.Fields(6)))
        situcps2(cpsind).Fields(CPS_RAISON_SOCIALE_STRUCTURE) = (ucasejc(situcps2(cpsind).Fields(7)))
        If IsNumeric(situcps2(cpsind).Fields(CPS_ZONE_TARIFAIRE)) Then
            situcps2(cpsind).Fields(CPS_ZONE_TARIFAIRE) = VB6.Format(Val(situcps2(cpsind).Fields(CPS_ZONE_TARIFAIRE)), "00")
        Else
            situcps2(cpsind).Fields(CPS_ZONE_TARIFAIRE) = "00"
        End If
        If IsNumeric(situcps2(cpsind).Fields(CPS_CODE_CONVENTION)) Then
            situcps2(cpsind).Fields(CPS_CODE_CONVENTION) = VB6.Format(Val(situcps2(cpsind).Fields(CPS_CODE_CONVENTION)), "0")
        Else
            situcps2(cpsind).Fields(CPS_CODE_CONVENTION) = "0"
        End If
        If IsNumeric(situcps2(cpsind).Fields(CPS_ZONE_IK)) Then
            situcps2(cpsind).Fields(CPS_ZONE_IK) = VB6.Format(Val(situcps2(cpsind).Fields(CPS_ZONE_IK)), "00")
        Else
            situcps2(cpsind).Fields(CPS_ZONE_IK) = "00"
        End If
        If IsNumeric(situcps2(cpsind).Fields(CPS_AGREMENT1)) Then
            situcps2(cpsind).Fields(CPS_AGREMENT1) = VB6.Format(Val(situcps2(cpsind).Fields(CPS_AGREMENT1)), "0")
        Else
            situcps2(cpsind).Fields(CPS_AGREMENT1) = "0"
        End If


    End Sub
    ''' <summary>
    ''' Loads the practitioner's option flags from praticien, with these defaults. Without a row,
    ''' CCAM and NGAP are on and executant, STS and return processing are off. A null column turns
    ''' CCAM, NGAP, STS and STS assistance on, and executant and STS display off. The TLA mode comes
    ''' from the ini key general/TLA and is kept only for the listed specialties, where it also
    ''' enables the fifth mdfse option. Any error jumps straight to the label, leaving the flags
    ''' that were already set and skipping determineplafondmtm.
    ''' </summary>
    Sub ChargementOptionsPraticien()
        Dim rs As DAO.Recordset
        On Error GoTo erreur
        rs = bdd.OpenRecordset("select * from praticien where idps =" & identtableprat)
        If rs.EOF Then
            gestionCCAM = True
            gestionNGAP = True
            gestionExecutant = False


            utilisationSTS = False
            STSassistanceAuto = False
            STSaffichageInformation = False
            PSutilisationSTS = False
            traiterretours = False
        Else
            If IsDBNull(rs.Fields("gestionCCAM").Value) Then
                gestionCCAM = True
            Else
                gestionCCAM = rs.Fields("gestionCCAM").Value
            End If
            If IsDBNull(rs.Fields("gestionNGAP").Value) Then
                gestionNGAP = True
            Else
                gestionNGAP = rs.Fields("gestionNGAP").Value
            End If
            If IsDBNull(rs.Fields("gestionExecutant").Value) Then
                gestionExecutant = False
            Else
                gestionExecutant = rs.Fields("gestionExecutant").Value
            End If
            If IsDBNull(rs.Fields("utilisationSTS").Value) Then
                utilisationSTS = True
                PSutilisationSTS = True
            Else
                utilisationSTS = rs.Fields("utilisationSTS").Value
                ' PSutilisationSTS receives the same value as utilisationSTS, so both start equal
                ' after each load.
                PSutilisationSTS = rs.Fields("utilisationSTS").Value
            End If
            If IsDBNull(rs.Fields("STSassistanceAuto").Value) Then
                STSassistanceAuto = True
            Else
                STSassistanceAuto = rs.Fields("STSassistanceAuto").Value
            End If
            If IsDBNull(rs.Fields("STSaffichageinformation").Value) Then
                STSaffichageInformation = False
            Else
                STSaffichageInformation = rs.Fields("STSaffichageinformation").Value
            End If
            'on teste si le parametre des tierces personnes agréées est présent dans le Cecini
            Dim parametresitua As Integer
            parametresitua = GetPrivateProfileint("general", "TLA", 0, tcecini)
            If parametresitua Then
                modeTLA = True
            Else
                modeTLA = False
            End If
            ' Sort du mode TLA si la spécialité ne l'utilise pas 
            Select Case rs.Fields("specialite").Value
                Case 6, 18, 19, 36, 37, 38, 44, 45, 74, 76, 78
                    'specialité permettant la télétransmission via un Tiers Agréé
                    'conserve le mode
                Case Else
                    modeTLA = False
            End Select

            If modeTLA Then
                My.Forms.Formsoin.mdfse(4).Enabled = True
            Else
                My.Forms.Formsoin.mdfse(4).Enabled = False
            End If

            traiterretours = rs.Fields("traiterretours").Value
        End If
        determineplafondmtm()
erreur:
        ' The label is also reached on the normal path, so the recordset is closed whether or not
        ' an error occurred.
        If Not rs Is Nothing Then rs.Close()
    End Sub
    ''' <summary>
    ''' Makes sure mutuelles4 has complementary-insurer rows for the current specialty. If there are
    ''' none, it copies every generic row (null or 0 specialty and no typepresta) and stamps the
    ''' specialty on each copy; if no generic row exists either, it only shows a message.
    ''' </summary>
    Public Sub chargermutuellesspecialite()
        Dim sqlstr As String
        Dim rsch As DAO.Recordset
        Dim rsinsert As DAO.Recordset
        Dim dfd As Object

        sqlstr = "select * from mutuelles4 where specialite=" & situcps(situec).Fields(CPS_CODE_SPECIALITE)
        rsch = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rsch.EOF And rsch.EOF Then
            rsch.Close()
            rsch = Nothing
            sqlstr = "select * from mutuelles4 where (specialite is null or specialite=0) and (typepresta is null or typepresta='')"
            rsch = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rsch.EOF And rsch.BOF Then
                MsgBox("Pas de complémentaires dans le standard. Il est recommandé d'importer la base de reference")
            Else
                MsgBox("Recopie des conventions complémentaires standard pour votre spécialité")
                sqlstr = "select * from mutuelles4 where specialite=" & situcps(situec).Fields(CPS_CODE_SPECIALITE)
                rsinsert = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                Do While Not rsch.EOF
                    rsinsert.AddNew()
                    For Each dfd In rsch.Fields
                        ' Every column is copied except numero, so each copy gets its own numero
                        ' instead of the source row's.
                        If dfd.Name <> "numero" Then rsinsert.Fields(dfd.Name).Value = rsch.Fields(dfd.Name).Value
                    Next
                    rsinsert.Fields("specialite").Value = situcps(situec).Fields(CPS_CODE_SPECIALITE)
                    rsinsert.Update(DAO.UpdateTypeEnum.dbUpdateRegular)
                    rsch.MoveNext()
                Loop
                rsinsert.Close()
                rsinsert = Nothing
            End If
        End If
        rsch.Close()
        rsch = Nothing
    End Sub
End Module
