' Reads the professional card (CPS) through the Fisisv32 calls, turns the returned text buffers
' into the shared bloc1cps and situcps structures, and prepares the practitioner's working context
' from the DAO database. lire_carte_ps runs a bounded retry loop and passes each return code
' through controle_erreur_lecture_cps. On success charger_carte_ps fetches up to ten situation
' blocks and checks replacement, health-centre and specialty rules. For a single situation it then
' loads supplements and prices, the caisse number, options, the specialty label and the mutual
' list, all of which read situcps(situec) and identtableprat. A parallel set of routines fills the
' second-card structures. Most results are passed through public module fields, so the order of
' calls matters.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module vbcartecps
    ''' <summary>
    ''' Shared recordset used by charge_cps_remp and charge_cps_CS; each of them closes it and sets
    ''' it to Nothing before returning, so it holds no open cursor between calls.
    ''' </summary>
    Public rs As DAO.Recordset
    ''' <summary>
    ''' identremplace and cleidentremplace come from the replaced practitioner's praticien row in
    ''' charge_cps_remp; cleidentremplacant is the card's own key from situation field 9.
    ''' </summary>
    Public identremplace, cleidentremplace, cleidentremplacant As String
    ''' <summary>
    ''' nosituremplace is the replaced practitioner's situation number; CaisseExecutant is copied
    ''' from praticien.caisseexecutant by chargementcaissepraticien, after a value has been asked
    ''' for when it was empty or zero.
    ''' </summary>
    Public nosituremplace, CaisseExecutant As Short
    ''' <summary>
    ''' Filled together in charge_cps_remp: the replacement's names come from identity fields 5 and
    ''' 6 of the card, the replaced practitioner's names from the praticien row.
    ''' </summary>
    Public nomremplace, prenomremplace, nomremplacant, prenomremplacant As String
    ''' <summary>
    ''' Set by ChargementOptionsPraticien; a null column gives True for STSassistanceAuto and
    ''' PSutilisationSTS and False for STSaffichageInformation, and a missing praticien row sets all
    ''' three to False.
    ''' </summary>
    Public STSassistanceAuto, STSaffichageInformation, PSutilisationSTS As Boolean
    ''' <summary>
    ''' Only return code 61441 is silenced by this flag; lire_carte_ps then treats the read as
    ''' failed (action 1) without showing any message.
    ''' </summary>
    Public pasdemessagecpsnonpresente As Boolean ' quand true on ne prévient pas l'absence de CPS
    ''' <summary>
    ''' Read by recemmentinstalle and sousmedicalisee; they only give True when the text here passes
    ''' IsDate, so a blank value always yields False.
    ''' </summary>
    Public datepreminstall As New VB6.FixedLengthString(10)
    Public dateinstallsm As New VB6.FixedLengthString(10)
    Public optioncoordination As New VB6.FixedLengthString(1)
    ''' <summary>
    ''' nomcps keeps the holder name stored by charger_carte_ps so lire_carte_ps can skip reloading
    ''' the same card; nomcps2 is reset to "####" at each lire_carte_ps2 call; tb is the
    ''' 64000-character buffer handed to FISISV_RecupStruct.
    ''' </summary>
    Public identcps, nomcps, nomcps2, tb As String
    ''' <summary>
    ''' Last FISISV_RecupStruct result: 1 for the identity block, 2 for a situation block, and a
    ''' negative value once no more blocks exist.
    ''' </summary>
    Public ret As Integer
    ''' <summary>
    ''' Intervals applied to the caller's timer: the long one after a card is read successfully, the
    ''' short one when the identity block is not returned or the card is gone.
    ''' </summary>
    Public timerlongcps As Integer
    Public timercourtcps As Integer
    Public listeIdentifiantsPraticiens As New System.Collections.Generic.List(Of Integer)
    Public listeIdentifiantsPrescripteurs As New System.Collections.Generic.List(Of Integer)
    Public listeIdentifiantsSpecialitesPrescripteursSNCF As New System.Collections.Generic.List(Of Integer)
    Public typeTLA As TLAmod.eConfigTLA
    ''' <summary>
    ''' One-letter practitioner type from dettypps for the current situation's specialty, set in
    ''' charger_carte_ps just after situec is chosen.
    ''' </summary>
    Public typps As String

    ''' <summary>
    ''' Loads the night, holiday and emergency supplements for the current situation's specialty
    ''' from saisie_actes plus posteuro into shared variables, plus the NUITSFI and FERIESFI
    ''' variants for specialty 21. When a query finds no row the variable keeps whatever value it
    ''' had before. If the per-identifier TARIFSSECU parameter is "1", every other act of that
    ''' specialty or 'ALL' is compared with the reference table prixprestE, and the user may accept
    ''' each new price. The specialty view is switched at the end whether or not prices were
    ''' checked.
    ''' </summary>
    Public Sub chargementprestanuitferie()
        'complement prestation nuit
        Dim p As Boolean
        ' The specialty text goes through CDbl, Str$ and Trim, so a card value "01" becomes "1" in
        ' the query; Str$ puts a leading space before positive numbers, which Trim removes.
        sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str$(CDbl(situcps(situec).Fields(13)))) & "' and acte_saisi='NUIT'"
        Dim rsacte As DAO.Recordset = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF both True only on an empty result, so the first row is read whenever one
        ' exists.
        If Not (rsacte.EOF And rsacte.BOF) Then
            complementprestationnuit = rsacte.Fields("prix_acte").Value
            ' The old price is kept only when both the old price and its end date are filled;
            ' otherwise both are reset, the price to 0 and the date to the OLE Automation base
            ' date.
            If IsDBNull(rsacte.Fields("ancien_prix_acte").Value) = True Or IsDBNull(rsacte.Fields("ANCIEN_PRIX_DATE_FIN").Value) Then
                anciencomplementprestationnuit = 0
                anciennedatecomplementprestationnuit = Date.FromOADate(0)
            Else
                anciencomplementprestationnuit = rsacte.Fields("ancien_prix_acte").Value
                anciennedatecomplementprestationnuit = rsacte.Fields("ANCIEN_PRIX_DATE_FIN").Value
            End If
        End If
        rsacte.Close()
        rsacte = Nothing

        'complement prestation ferie
        sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str$(CDbl(situcps(situec).Fields(13)))) & "' and acte_saisi='FERIE'"
        rsacte = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (rsacte.EOF And rsacte.BOF) Then
            complementprestationferie = rsacte.Fields("prix_acte").Value
        End If
        rsacte.Close()
        rsacte = Nothing

        'complement prestation urgence
        sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str$(CDbl(situcps(situec).Fields(13)))) & "' and acte_saisi='URGENCE'"
        rsacte = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (rsacte.EOF And rsacte.BOF) Then
            complementprestationurgence = rsacte.Fields("prix_acte").Value
        End If
        rsacte.Close()
        rsacte = Nothing
        ' This test uses the raw field text, unlike the queries, so it matches only when field 13
        ' reads exactly "21".
        If situcps(situec).Fields(13) = "21" Then   'infirmière sans forfait infirmier
            'complement prestation nuit
            sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str$(CDbl(situcps(situec).Fields(13)))) & "' and acte_saisi='NUITSFI'"
            rsacte = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (rsacte.EOF And rsacte.BOF) Then
                complementprestationnuitsfi = rsacte.Fields("prix_acte").Value
            End If
            rsacte.Close()
            rsacte = Nothing

            'complement prestation ferie
            sqlstr = "select * from saisie_actes" & posteuro & " where specialite='" & Trim(Str$(CDbl(situcps(situec).Fields(13)))) & "' and acte_saisi='FERIESFI'"
            rsacte = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (rsacte.EOF And rsacte.BOF) Then
                complementprestationferiesfi = rsacte.Fields("prix_acte").Value
            End If
            rsacte.Close()
            rsacte = Nothing
        End If

        'verification des prix
        Dim verified As Integer
        Dim rsconv As DAO.Recordset
        ' The parameter name is the billing identifier (situation field 8) followed by TARIFSSECU,
        ' with default "0", so price checking is switched on per identifier and stays off unless
        ' set to "1".
        If Trim(interface_entree_generale_librairie.LireParametre(bdd, situcps(situec).Fields(8) & "TARIFSSECU", "0")) = "1" Then
            ' Supplement acts are left out because they were loaded above; the dynaset type is
            ' needed so rsacte.Edit can rewrite prix_acte.
            sqlstr = "select * from saisie_actes" & posteuro & " where (specialite='" & Trim(Str$(CDbl(situcps(situec).Fields(13)))) & "' or specialite='ALL') and acte_saisi<>'FERIE' and acte_saisi<>'NUIT' and acte_saisi<>'FERIESFI' and acte_saisi<>'NUITSFI'  order by acte_saisi"
            rsacte = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Not (rsacte.EOF And rsacte.BOF) Then
                Do Until rsacte.EOF
                    ' p turns True once the user presses Cancel; the loop still walks the
                    ' remaining rows but asks no further questions.
                    If p = False Then
                        If accesbd32.videsinull(rsacte.Fields("acte_saisi")) <> "" Then
                            ' Finds a reference price for the same act, specialty and convention
                            ' code (field 12) whose finvalid lies after today; the date is written
                            ' mm/dd/yyyy between # signs as DAO SQL requires, and apostrophes in
                            ' the act code are doubled.
                            sqlstr = "select * from prixprestE where prestation='" & Replace(rsacte.Fields("acte_saisi").Value, "'", "''") & "' and specia=" & Trim(Str$(CDbl(situcps(situec).Fields(13)))) & " and convention=" & situcps(situec).Fields(12) & " and finvalid>#" & VB6.Format(Now, "mm/dd/yyyy") & "#"
                            rsconv = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                            If Not (rsconv.EOF And rsconv.BOF) Then
                                ' Only the first matching reference row is compared; a row with
                                ' the same price produces no prompt.
                                If rsconv.Fields("prixconv").Value <> rsacte.Fields("prix_acte").Value Then
                                    ' Yes copies the reference price into the personal row at
                                    ' once, No leaves the row as it is and moves on, Cancel sets p
                                    ' so no later act is offered.
                                    verified = MsgBox("Le tarif de l'acte " & rsacte.Fields("acte_saisi").Value & " a changé dans la NGAP. (de " & VB6.Format(rsacte.Fields("prix_acte").Value, "####.00") & " à " & VB6.Format(rsconv.Fields("prixconv").Value, "####.00") & ")" & vbCrLf & "Voulez-vous modifier votre tarif personnel maintenant ?", vbYesNoCancel)
                                    If verified = vbCancel Then
                                        p = True
                                    ElseIf verified = vbYes Then
                                        rsacte.Edit()
                                        rsacte.Fields("prix_acte").Value = rsconv.Fields("prixconv").Value
                                        rsacte.Update()
                                    End If
                                End If
                            End If
                            rsconv.Close()
                            rsconv = Nothing
                        End If
                    End If
                    rsacte.MoveNext()
                Loop
            End If
            rsacte.Close()
            rsacte = Nothing
        End If

        ' Runs with the same specialty field after supplements and prices are settled.
        gmanuelle.voirbaseselonspecialite(situcps(situec).Fields(13))

    End Sub

    ''' <summary>
    ''' Maps a reader return code to an action for the caller, showing a message for most codes: 0
    ''' success, 1 give up, 2 wait and retry, 3 ask whether to retry, 4 fatal. Select Case takes the
    ''' first branch that matches, so 65313 and 65535 get their own results before the Is &gt; 65280
    ''' branch. For example, 65300 gives the generic message and 2. lire_carte_ps and lire_carte_ps2
    ''' both branch on this value.
    ''' </summary>
    Public Function controle_erreur_lecture_cps(ByVal code As Integer) As Short
        Select Case code
            Case 0
                controle_erreur_lecture_cps = 0
            Case 4, 8
                MsgBox("Une autre application utilise le lecteur de carte, impossible de l'utiliser.")
                controle_erreur_lecture_cps = 1
            Case 8
                MsgBox("Une autre application utilise le lecteur de carte, impossible de l'utiliser.")
                controle_erreur_lecture_cps = 1
            Case 64
                MsgBox("Echange abandonné par le lecteur. Le lecteur a été réinitialisé.")
                controle_erreur_lecture_cps = 1
            Case 512
                MsgBox("Erreur de protocole pendant un échange avec le lecteur.")
                controle_erreur_lecture_cps = 1
            Case 1024
                MsgBox("Le lecteur de cartes SESAM-Vitale ne répond pas.")
                controle_erreur_lecture_cps = 1
            Case 2048
                MsgBox("Ouverture de session lecteur impossible : une session liant la ressource à une autre application est déjà ouverte par la même fonction.")
                controle_erreur_lecture_cps = 1
            Case 32776
                MsgBox("Ouverture de session lecteur impossible : le GALSS ou le PSS n'est pas correctement initialisé.")
                controle_erreur_lecture_cps = 1
            Case 36863
                MsgBox("Fonctionnalités du GALSS inaccessibles.")
                controle_erreur_lecture_cps = 1
            Case 61441
                MsgBox("Carte CPS absente" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez")
                controle_erreur_lecture_cps = 1
            Case 61488
                MsgBox("Erreur lecteur de cartes" & vbLf & vbCr & "Vérifier si la carte est bien introduite et recommencez")
                controle_erreur_lecture_cps = 2
            Case 61445
                MsgBox("Carte retirée du lecteur" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez")
                controle_erreur_lecture_cps = 2

            Case 61442
                MsgBox("Votre carte semble invalidée" & vbLf & vbCr & "Vérifiez-là avant de continuer" & vbCrLf & "Vérifiez également la date de votre lecteur SESAM-Vitale.")
                controle_erreur_lecture_cps = 1
            Case 61444
                MsgBox("Votre carte est introduite à l'envers" & vbLf & vbCr & "ou bien elle est invalidée" & vbLf & vbCr & "Vérifiez-là avant de continuer")
                controle_erreur_lecture_cps = 1
            ' No message here: the caller itself asks "retry?" for action 3.
            Case 61443
                controle_erreur_lecture_cps = 3 'pas de carte CPS

            Case 61474
                ' OK turns into action 2 (wait and read again), Cancel into action 1 (stop
                ' reading).
                Dim rep As Object = MsgBox("Sécurisation d'une série de lots en cours" & vbLf & vbCr & "Attendez la fin de cette action et recommencez la lecture", vbOKCancel)
                If rep = vbCancel Then controle_erreur_lecture_cps = 1 Else controle_erreur_lecture_cps = 2

            Case 61489
                MsgBox("Délai de saisie du code porteur dépassé" & vbLf & vbCr & "Vous avez deux minutes pour saisir ce code.")
                controle_erreur_lecture_cps = 3
            Case 61489 'ATTENTE ORDRE
                MsgBox("Message du lecteur incohérent" & vbLf & vbCr & "Eteignez le lecteur puis mettez-le sous tension, et attendez le message ATTENTE ORDRE")
                controle_erreur_lecture_cps = 2
            ' Silent give-up: the read stops with no message.
            Case 61697
                controle_erreur_lecture_cps = 1
            Case 61695
                MsgBox("Message du lecteur incohérent.")
                controle_erreur_lecture_cps = 2

            Case 63488
                MsgBox("Zone de mémoire non allouée" & vbLf & vbCr & "Appelez votre distributeur TRANSCAM")
                controle_erreur_lecture_cps = 1
            Case 63489
                MsgBox("Erreur d'allocation de la zone de mémoire en sortie" & vbLf & vbCr & "Fermez toutes les applications inutiles avant de continuer")
                controle_erreur_lecture_cps = 2
            Case 63490
                MsgBox("Format d'un paramètre d'entree incorrect" & vbLf & vbCr & "Appelez votre distributeur TRANSCAM")
                controle_erreur_lecture_cps = 1

            Case 65280
                MsgBox("Le lecteur de carte est en mode sécurisation des lots" & vbLf & vbCr & "Attendez la fin de cette action et recommencez la lecture", vbOKOnly)
                controle_erreur_lecture_cps = 2

            Case 65313
                MsgBox("Lecture CPS : Code de la carte CPS non identifié, relisez la carte CPS")
                controle_erreur_lecture_cps = 3
            ' Only this code yields 4, which makes lire_carte_ps free the reader resources and
            ' throw.
            Case 65535
                MsgBox("Erreur interne aux services SESAM-VITALE")
                controle_erreur_lecture_cps = 4
            ' Reached only by codes above 65280 other than 65313 and 65535, which were matched
            ' earlier.
            Case Is > 65280
                MsgBox("Erreur interne aux services SESAM-VITALE" & vbLf & vbCr & "Appelez votre distributeur TRANSCAM")
                controle_erreur_lecture_cps = 2
            ' Any unlisted code, negative values included, is treated as transient and retried.
            Case Else
                controle_erreur_lecture_cps = 2
        End Select
    End Function

    ''' <summary>
    ''' Returns True only when a card was read and loaded as new by charger_carte_ps. It refuses at
    ''' once if a Vitale or CPS read is already under way or there is no reader. The retry loop runs
    ''' at most 10 attempts, and each failure code is turned into an action by
    ''' controle_erreur_lecture_cps. enleveCPS comes back True when the card is treated as removed.
    ''' nbSitu receives the situation count from charger_carte_ps.
    ''' </summary>
    Public Function lire_carte_ps(ByRef contrtim As System.Windows.Forms.Timer, ByRef enleveCPS As Boolean, ByRef nouveau_praticien As Boolean, ByRef nbSitu As Integer) As Boolean
        Dim numero_essais As Integer
        Dim controle_carte As Integer
        Dim retourlecture As Integer
        enleveCPS = False
        ' enlecturevit and enlecturecps act as guards against a second read starting while one is
        ' running, for instance from a timer tick during DoEvents.
        If structures_publiques_cartevitale.enlecturevit Or structures_publiques_cps.enlecturecps Or Declarat.pasdelecteur Then
            lire_carte_ps = False
            Exit Function
        End If

        While True
            numero_essais = numero_essais + 1
            ' On the eleventh pass the card is marked absent and False is returned, so repeated
            ' action 2 or 3 answers cannot loop forever.
            If numero_essais > 10 Then
                structures_publiques_cps.cpspresente = 0
                structures_publiques_cps.enlecturecps = 0
                lire_carte_ps = False
                Exit Function
            End If

            structures_publiques_cps.enlecturecps = -1 'je n'efface pas la carte mais il y a deja eu une carte de presente peut etre il faut demander si la carte a été change
            ' Clearing moderemplacement stops a previous replacement choice from carrying over;
            ' charge_cps_remp sets it again if the card is a replacement.
            structures_publiques_cps.moderemplacement = 0
            tb = New String(" "c, 64000)
            'demarrage lecture
            retourlecture = Fisisv32.FISISV_LireCartePS(G_resCPS, G_resVitale, codepin)
            If retourlecture = 0 Then
                accesAdr.lireCartePS(G_resCPS, G_resVitale, codepin)
            End If
            ' Code 1024 skips the action mapping entirely, so retourlecture stays 1024 and the
            ' While loop simply repeats until the 10-attempt limit returns False.
            If retourlecture = 1024 Then
                ' uniquement pour les cartes périmées
                Application.DoEvents()
                Log("Erreur 1024 sur FISISV_LireCartePS")
            Else
                TrapError(retourlecture)
                ' Code 62976 stops the program after freeing resources; without this check it
                ' would fall into the default action 2 and be retried.
                If retourlecture = 62976 Then
                    MsgBox("Erreur d'initialisation de la bibliothèque SSV : impossible de continuer" & vbCrLf & "Vérifiez votre configuration (dossier c:\program files\sesam) et " & vbCrLf & "Vérifiez le contenu du fichier sesam.ini")
                    Fisisv32.LibererResourcesAvantFermeture()
                    Throw New System.Exception("Erreur d'initialisation de la bibliothèque SSV")
                End If

                ' With the flag set, an absent card fails quietly instead of showing the absence
                ' message.
                If retourlecture = 61441 And pasdemessagecpsnonpresente Then
                    controle_carte = 1
                Else
                    controle_carte = controle_erreur_lecture_cps(retourlecture)
                End If

                ' Only action 0, which comes from code 0, reaches Case Else and leaves the loop
                ' with a successful read.
                Select Case controle_carte
                    Case 1
                        structures_publiques_cps.enlecturecps = 0
                        structures_publiques_cps.cpspresente = 0
                        lire_carte_ps = False
                        Exit Function
                    Case 2 'attente 1 sec
                        ' The wait is 1000 DoEvents calls rather than a timed second, so its real
                        ' length depends on how busy the message queue is.
                        Dim attent As Integer
                        attent = 1
                        While attent <= 1000
                            Application.DoEvents()
                            attent = attent + 1
                        End While
                    Case 3 'essai redemande confirm en faisant une fonction
                        Dim rep As Object = MsgBox("Voulez-vous réessayer ?", vbYesNo)
                        If rep <> vbYes Then
                            structures_publiques_cps.enlecturecps = 0
                            structures_publiques_cps.cpspresente = 0
                            lire_carte_ps = False
                            Exit Function
                        End If
                    Case 4
                        Fisisv32.LibererResourcesAvantFermeture()
                        Throw New System.Exception("Lecture CPS Impossible")
                    Case Else
                        Exit While
                End Select
            End If
        End While
        ' Block 0 is the identity block; RecupStruct returns 1 for it.
        If retourlecture = 0 Then 'carte de CPS = retour 0
            If Not contrtim Is Nothing Then contrtim.Interval = timerlongcps
            tb = New String(" "c, 64000)
            ret = Fisisv32.FISISV_RecupStruct(0, tb, 64000)
            TrapError(ret)
            If ret = 1 Then
                'nom prenom
                structures_publiques_cps.bloc1cps = SSVBuffer2Bloc(tb)
                If structures_publiques_cps.bloc1cps.FieldsCount > 4 Then
                    ' A card still marked present whose upper-cased name equals nomcps is the same
                    ' card, so False is returned without reloading anything.
                    If ucasejc(structures_publiques_cps.bloc1cps.Fields(5)) = nomcps And structures_publiques_cps.cpspresente <> 0 Then
                        lire_carte_ps = False
                    Else
                        ' charger_carte_ps reads the situation blocks and sets nbSitu to the block
                        ' index reached, which is the number of situations plus one.
                        If charger_carte_ps(enleveCPS, nouveau_praticien, nbSitu) Then 'charger la carte en remplacement   **22/02/06**  (Au lieu de situec juste à l'instant du chargement des situations cps)
                            structures_publiques_cps.enlecturecps = 0
                            ' nbSitu below 3 with a True load means exactly one situation (nbSitu
                            ' 2), the only case where charger_carte_ps sets situec; with two or
                            ' more situations these loaders are not run here.
                            If nbSitu < 3 Then
                                chargementcaissepraticien()
                                ChargementOptionsPraticien()
                                facfse.ident.avecOct = interface_entree_generale_librairie.useOct() ' carte valide : utilisation d'OCT uniquement avec carte PS
                                detlibspe()
                                chargermutuellesspecialite()
                            End If
                            Return True
                        End If
                    End If
                Else
                    ' Fewer than five fields means the identity block cannot contain the name read
                    ' from field 5.
                    MsgBox("carte bizarre.")
                End If
            Else
                If Not contrtim Is Nothing Then contrtim.Interval = timercourtcps
            End If
        Else
            enleve_cps()
            enleveCPS = True
            If Not contrtim Is Nothing Then contrtim.Interval = timercourtcps
        End If
        ' Reaching this point means no new card was loaded, whatever the reason.
        structures_publiques_cps.enlecturecps = 0
        Return False
    End Function

    ''' <summary>
    ''' Marks the card absent; situec goes back to 0 unless cpsmanuelle is set, in which case the
    ''' current situation is kept.
    ''' </summary>
    Public Sub enleve_cps()
        structures_publiques_cps.cpspresente = 0
        If Not cpsmanuelle Then
            structures_publiques_cps.situec = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads the situation blocks of the card and returns True once at least one was found and, for
    ''' a single situation, the card passed the replacement, health-centre and specialty checks.
    ''' With two or more situations it only reads them and leaves situec alone. A rejected card is
    ''' unloaded through enleve_cps with enleveCPS set to True, while an invalid specialty only
    ''' clears identtableprat. nbSituation receives the final block index.
    ''' </summary>
    Public Function charger_carte_ps(ByRef enleveCPS As Boolean, ByRef nouveau_praticien As Boolean, ByRef nbSituation As Integer) As Boolean
        enleveCPS = False

        ' Situation blocks start at 1. A return of 2 is a situation block, and a negative return
        ' ends the list. At most 10 situations are read, as many as situcps holds.
        structures_publiques_cps.indbcps = 1
        Do
            tb = New String(" "c, 64000)
            ret = Fisisv32.FISISV_RecupStruct(structures_publiques_cps.indbcps, tb, 64000)
            TrapError(ret)
            If ret = 2 Then 'retour 2 = bloc 2
                ' Each block is parsed by SSVBuffer2Bloc and then normalised by
                ' controle_carte_cps, so later tests see zero-padded zone and convention fields.
                structures_publiques_cps.situcps(structures_publiques_cps.indbcps) = SSVBuffer2Bloc(tb)
                controle_carte_cps(structures_publiques_cps.indbcps)
            Else
                If ret < 0 Then
                    Exit Do
                Else
                    MsgBox("bloc 2 retour différent ??")
                End If
            End If
            structures_publiques_cps.indbcps = structures_publiques_cps.indbcps + 1
        Loop Until structures_publiques_cps.indbcps > 10

        ' Example: three situation blocks followed by a negative return leave indbcps at 4.
        nbSituation = structures_publiques_cps.indbcps

        '**22/02/06**
        If structures_publiques_cps.indbcps = 1 Then
            structures_publiques_cps.identtableprat = 0
            charger_carte_ps = False
            Exit Function
        ElseIf structures_publiques_cps.indbcps < 3 Then
            ' Specialty "99" cards are accepted only through cpsremplacantouCS; in health-centre
            ' mode any other card is refused just after.
            If structures_publiques_cps.situcps(1).Fields(13) = "99" Then 'c'est un remplacant on verifie si il remplace sinon on refuse de prendre la main
                If cpsremplacantouCS(1) < 0 Then
                    structures_publiques_cps.identtableprat = 0
                    MsgBox("Cette carte ne peut être utilisée actuellement")
                    enleve_cps()
                    enleveCPS = True
                    charger_carte_ps = False
                    Exit Function
                End If
            ElseIf structures_publiques_cps.modecentredesante Then
                structures_publiques_cps.identtableprat = 0
                MsgBox("Mode CENTRE de SANTE : TransCAM n'accepte que les cartes centre de santé dans ce mode.")
                enleve_cps()
                enleveCPS = True
                charger_carte_ps = False
                Exit Function
            End If

            ' Val turns the specialty text into a number, so "01" and "1" are treated alike.
            If verifspecialitevalide(Val(structures_publiques_cps.situcps(1).Fields(13))) = False Then
                structures_publiques_cps.identtableprat = 0
                charger_carte_ps = False
                Exit Function
            End If

            ' The card is marked present before waiting for loginec to return to 0; DoEvents lets
            ' that login finish during the wait.
            structures_publiques_cps.cpspresente = -1
            Do While structures_publiques_librairie.loginec <> 0
                Application.DoEvents()
            Loop
            ' enregcps, dettypps and chargementprestanuitferie all read situcps(situec), so situec
            ' must be set before they are called.
            structures_publiques_cps.situec = 1 ' igal a 1 en cas de remplacment on prend la carte par defaut
            nomcps = structures_publiques_cps.bloc1cps.Fields(5)
            typps = dettypps(structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13))
            enregcps(structures_publiques_cps.situec, nouveau_praticien)
            chargementprestanuitferie()
        End If
        charger_carte_ps = True
    End Function

    ''' <summary>
    ''' Returns 1 when situation fields 13 and 14 are "99", field 12 is "9" and field 15 is "09",
    ''' and the health-centre or replacement load then succeeds; otherwise -1. These values match
    ''' the padded forms that controle_carte_cps produces.
    ''' </summary>
    Public Function cpsremplacantouCS(ByRef situation As Short) As Integer
        cpsremplacantouCS = -1

        ' The health-centre branch also needs character 3 of field 8 to be "0", field 10 to be
        ' blank and the holder name to be present; for example a field 8 of "120123456" passes the
        ' character test.
        If structures_publiques_cps.situcps(situation).Fields(13) = "99" AndAlso structures_publiques_cps.situcps(situation).Fields(14) = "99" AndAlso structures_publiques_cps.situcps(situation).Fields(12) = "9" AndAlso structures_publiques_cps.situcps(situation).Fields(15) = "09" AndAlso (Mid$(structures_publiques_cps.situcps(situation).Fields(8), 3, 1) = "0" And Trim(structures_publiques_cps.situcps(situation).Fields(10)) = "") AndAlso Not structures_publiques_cps.bloc1cps.Fields(5) = "" Then
            If structures_publiques_cps.modecentredesante Then
                If charge_cps_CS(situation) >= 0 Then cpsremplacantouCS = 1
            Else
                ' A health-centre card outside that mode is refused here with -1 and never reaches
                ' the replacement branch below.
                MsgBox("Carte de Professionnel CENTRE DE SANTE. TransCAM n'est pas configuré pour accepter votre carte")
            End If
        ElseIf structures_publiques_cps.situcps(situation).Fields(13) = "99" AndAlso structures_publiques_cps.situcps(situation).Fields(14) = "99" AndAlso structures_publiques_cps.situcps(situation).Fields(12) = "9" AndAlso structures_publiques_cps.situcps(situation).Fields(15) = "09" Then
            If charge_cps_remp(situation) >= 0 Then cpsremplacantouCS = 1
        End If
    End Function

    ''' <summary>
    ''' critremp holds seven day flags, then optionally a start and an end date written yyyymmdd. At
    ''' length 23 the start is read from characters 8 to 15 and the end from 16 to 23, each rebuilt
    ''' as dd/mm/yyyy for CDate. A length of 7, or any length other than 7 or 23, uses a fixed wide
    ''' range.
    ''' </summary>
    Public Function remplacementautoriseunjour(ByVal critremp As String) As Boolean
        Dim aujourdhui As Integer
        Dim debutaut, finaut As Date
        remplacementautoriseunjour = False
        ' A blank or short rule means no restriction, so the replacement is allowed every day.
        If critremp = "" Or Len(critremp) < 7 Then remplacementautoriseunjour = True : Exit Function

        If Len(critremp) = 7 Then
            debutaut = CDate("01/01/2000")
            finaut = CDate("31/12/3999")
        ElseIf Len(critremp) = 23 Then
            debutaut = CDate(Mid(critremp, 14, 2) & "/" & Mid(critremp, 12, 2) & "/" & Mid(critremp, 8, 4))
            finaut = CDate(Mid(critremp, 22, 2) & "/" & Mid(critremp, 20, 2) & "/" & Mid(critremp, 16, 4))
        Else
            debutaut = CDate("01/01/2000")
            finaut = CDate("31/12/3999")
        End If

        aujourdhui = Now.DayOfWeek
        If aujourdhui = 0 Then aujourdhui = 7
        ' The character at position DayOfWeek is read, so Monday is position 1, Saturday is
        ' position 6 and Sunday, turned from 0 into 7 above, is position 7. Only "O" allows the
        ' replacement on that day.
        If Mid(critremp, aujourdhui, 1) = "O" Then
            ' The start is compared with the current date and time, the end with today's date
            ' only, so the whole last day is allowed.
            If Now >= debutaut And Now.Date <= finaut Then
                remplacementautoriseunjour = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Counts the remplacant rows whose datesremplacement allows today. It rewinds the recordset
    ''' before and after counting, so the caller can still read from the first row. charge_cps_remp
    ''' only calls it after checking that the recordset is not empty.
    ''' </summary>
    Public Function remplacementsautorisecejour(ByVal rs As DAO.Recordset) As Integer
        '***16/01/2006***
        Dim i As Integer
        rs.MoveFirst()

        i = 0
        While Not rs.EOF
            Try
                ' A rule whose dates CDate cannot parse throws, and the Catch counts that row as
                ' allowed.
                If remplacementautoriseunjour(videsinull(rs.Fields("datesremplacement"))) Then
                    i = i + 1
                End If
            Catch ex As System.Exception
                i = i + 1
            End Try
            rs.MoveNext()
        End While
        rs.MoveFirst()
        remplacementsautorisecejour = i
    End Function

    ''' <summary>
    ''' Looks for remplacant rows that match the card through any of four identifiers: national id
    ''' with key, national id alone, billing id with key from fields 8 and 9, and fields 10 and 11.
    ''' Only rows for this situation number are kept. After the day check and the user's choice, the
    ''' replaced practitioner's praticien row overwrites the tariff, convention, IK, approval,
    ''' specialty and structure fields of situcps(situation). The result is 0 only when that copy
    ''' was made and -1 on every other path.
    ''' </summary>
    Public Function charge_cps_remp(ByRef situation As Object) As Integer
        Dim nbrecteuremp As Integer
        Dim stringsqlrempla As String
        charge_cps_remp = -1

        ' Identifiers are trimmed and apostrophes doubled before being put into the SQL text; the
        ' order by situationremplace sets which row comes first.
        stringsqlrempla = "SELECT  * From remplacant WHERE (identremplacant='" & Replace(Trim$(structures_publiques_cps.bloc1cps.Fields(2)) & Trim$(structures_publiques_cps.bloc1cps.Fields(3)), "'", "''") & "' or identremplacant='" & Replace(Trim$(structures_publiques_cps.bloc1cps.Fields(2)), "'", "''") & "' or identremplacant='" & Replace(Trim$(structures_publiques_cps.situcps(situation).Fields(8) & structures_publiques_cps.situcps(situation).Fields(9)), "'", "''") & "' or identremplacant='" & Replace(Trim$(structures_publiques_cps.situcps(situation).Fields(10) & structures_publiques_cps.situcps(situation).Fields(11)), "'", "''") & "') and situationremplacant=" & Trim$(Str(situation)) & " order by situationremplace"
        rs = accesbd32.bdd.OpenRecordset(stringsqlrempla)

        If rs.EOF = True Then
            MsgBox("Votre situation de remplaçant doit être définie dans TransCAM : " & vbCrLf & vbCrLf & "Identification nationale : " & Mid$(Trim$(structures_publiques_cps.bloc1cps.Fields(2)), 1, (Len(Trim$(structures_publiques_cps.bloc1cps.Fields(2))) - 1)) & vbCrLf & "Clé de l'identification nationale : " & structures_publiques_cps.bloc1cps.Fields(3) & vbCrLf & vbCrLf & "Identification de facturation : " & structures_publiques_cps.situcps(situation).Fields(8) & vbCrLf & "Clé de l'identification de facturation : " & structures_publiques_cps.situcps(situation).Fields(9) & vbCrLf & "Nom du remplacant : " & structures_publiques_cps.bloc1cps.Fields(5) & vbCrLf & "Prénom du remplacant : " & structures_publiques_cps.bloc1cps.Fields(6) & vbCrLf, MsgBoxStyle.Exclamation, "TransCAM")
        Else
            '**16/01/2006*
            nbrecteuremp = remplacementsautorisecejour(rs)
            If nbrecteuremp = 0 Then
                MsgBox("Votre situation de remplaçant est définie dans TransCAM : " & vbCrLf & vbCrLf & "Mais le remplacement n'est pas possible aujourd'hui selon les règles définies par le remplacé", MsgBoxStyle.Exclamation, "TransCAM")
            Else
                structures_publiques_librairie.interface_librairie.affiche_choix_situation_remplacement_praticien()
                ' A cancelled choice leaves the result at -1, so cpsremplacantouCS refuses the
                ' card.
                If structures_publiques_cps.moderemplacement = -99 Then
                    '0 ou -99 si le remplacement est annulé
                    structures_publiques_cps.moderemplacement = 0 ' sans remplacement
                Else
                    ' identremplace and IdPS are read from the current row of the remplacant
                    ' recordset, the one left active after the choice dialog.
                    stringsqlrempla = "SELECT  * From praticien WHERE noidentfac='" & Replace(Trim$(rs.Fields("identremplace").Value), "'", "''") & "' and idps=" & Trim$(rs.Fields("IdPS").Value)
                    rs.Close()
                    rs = Nothing

                    rs = accesbd32.bdd.OpenRecordset(stringsqlrempla)

                    If rs.EOF = True Then
                        MsgBox("Impossible de trouver les informations correspondant à la situation de facturation du remplacé")
                    Else
                        ' From here on the situation bills with the replaced practitioner's tariff
                        ' zone, convention code, IK zone, approvals and specialty instead of the
                        ' card's own values.
                        structures_publiques_cps.situcps(situation).Fields(14) = rs.Fields("zonetarifaire").Value
                        structures_publiques_cps.situcps(situation).Fields(12) = rs.Fields("codconventionnel").Value
                        structures_publiques_cps.situcps(situation).Fields(15) = rs.Fields("zoneik").Value
                        structures_publiques_cps.situcps(situation).Fields(16) = rs.Fields("agrement1").Value
                        structures_publiques_cps.situcps(situation).Fields(13) = rs.Fields("specialite").Value
                        structures_publiques_cps.situcps(situation).Fields(4) = accesbd32.videsinull(rs.Fields("typidentstruc"))
                        structures_publiques_cps.situcps(situation).Fields(5) = accesbd32.videsinull(rs.Fields("noidentstruc"))
                        structures_publiques_cps.situcps(situation).Fields(6) = accesbd32.videsinull(rs.Fields("cleidentstruc"))
                        structures_publiques_cps.situcps(situation).Fields(7) = accesbd32.videsinull(rs.Fields("raisonsocstruc"))

                        identremplace = rs.Fields("noidentfac").Value
                        cleidentremplace = rs.Fields("cleidentfac").Value

                        structures_publiques_cps.moderemplacement = 1

                        charge_cps_remp = 0

                        ' Fields 8 and 9 are not overwritten, so the replacement's own billing
                        ' identifier and key are still the card's values.
                        structures_publiques_cps.identremplacant = structures_publiques_cps.situcps(situation).Fields(8)
                        cleidentremplacant = structures_publiques_cps.situcps(situation).Fields(9)
                        structures_publiques_cps.situcps(situation).Fields(17) = accesbd32.videsinull(rs.Fields("agrement2"))
                        structures_publiques_cps.situcps(situation).Fields(18) = accesbd32.videsinull(rs.Fields("agrement3"))

                        nomremplacant = structures_publiques_cps.bloc1cps.Fields(5)
                        prenomremplacant = structures_publiques_cps.bloc1cps.Fields(6)
                        nomremplace = rs.Fields("nomps").Value
                        prenomremplace = rs.Fields("prenomps").Value
                        nosituremplace = rs.Fields("numerosituation").Value
                        rs.Close()
                        rs = Nothing
                    End If
                End If
            End If
        End If
        ' Closes the recordset on the paths that left it open: no row, no row allowed today,
        ' cancelled choice, or replaced practitioner not found.
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds the praticien row whose billing id equals situation field 8 and whose name and first
    ''' name equal the card holder's. It checks the tariff zone against the specialty group, then
    ''' the IK zone, then the convention code. If all pass, those values are copied into the
    ''' situation, health-centre mode is set and 0 is returned. If any test fails, or more than one
    ''' row matches, -1 is returned.
    ''' </summary>
    Public Function charge_cps_CS(ByRef situation As Object) As Integer
        Dim stringsqlrempla As String
        charge_cps_CS = -1

        stringsqlrempla = "SELECT  * From praticien WHERE noidentfac='" & Replace(structures_publiques_cps.situcps(situation).Fields(8), "'", "''") & "' and nomps='" & Replace(structures_publiques_cps.bloc1cps.Fields(5), "'", "''") & "' and prenomps='" & Replace(structures_publiques_cps.bloc1cps.Fields(6), "'", "''") & "'"
        rs = accesbd32.bdd.OpenRecordset(stringsqlrempla)

        If rs.EOF = True Then
            MsgBox("Impossible de trouver les informations correspondant à la situation de facturation de ce Centre de Santé : " & vbCrLf & vbCrLf & "Identification de facturation : " & structures_publiques_cps.situcps(situation).Fields(8) & vbCrLf & "Clé de l'identification de facturation : " & structures_publiques_cps.situcps(situation).Fields(9) & vbCrLf & "Nom du praticien : " & structures_publiques_cps.bloc1cps.Fields(5) & vbCrLf & "Prénom du praticien : " & structures_publiques_cps.bloc1cps.Fields(6) & vbCrLf & vbCrLf & "Vous devez définir ce praticien dans TransCAM avant d'utiliser cette carte.", MsgBoxStyle.Exclamation, "TransCAM")
        Else
            ' MoveLast is needed so RecordCount counts every matching row rather than only the
            ' rows visited so far.
            rs.MoveLast()
            If rs.RecordCount <= 1 Then
                ' Specialty 24 would also be type "A", but this first branch catches it, so only
                ' zones 10 and 20 are accepted for it, not 30.
                If rs.Fields("specialite").Value = 21 Or rs.Fields("specialite").Value = 24 Or rs.Fields("specialite").Value = 19 Then
                    If rs.Fields("zonetarifaire").Value <> 10 And rs.Fields("zonetarifaire").Value <> 20 Then
                        'generale ou actuellement encadrement
                        MsgBox("Zone tarifaire invalide pour cette spécialité")
                        ' The GoTo skips the close below, but finanormale closes the recordset on
                        ' this path too.
                        GoTo finanormale
                    End If
                ElseIf dettypps(rs.Fields("specialite").Value) = "A" Then
                    If rs.Fields("zonetarifaire").Value <> 10 And rs.Fields("zonetarifaire").Value <> 20 And rs.Fields("zonetarifaire").Value <> 30 Then
                        MsgBox("Zone tarifaire invalide pour cette spécialité")
                        GoTo finanormale
                    End If
                ElseIf dettypps(rs.Fields("specialite").Value) = "R" Then
                    If rs.Fields("zonetarifaire").Value <> 10 And rs.Fields("zonetarifaire").Value <> 11 And rs.Fields("zonetarifaire").Value <> 20 And rs.Fields("zonetarifaire").Value <> 22 Then
                        MsgBox("Zone tarifaire invalide pour cette spécialité")
                        GoTo finanormale
                    End If
                End If

                ' The IK zone must be 0, 1 or 2, for every specialty.
                If rs.Fields("zoneik").Value <> 0 And rs.Fields("zoneik").Value <> 1 And rs.Fields("zoneik").Value <> 2 Then
                    MsgBox("Zone IK invalide")
                    GoTo finanormale
                End If
                If Trim(rs.Fields("codconventionnel").Value) <> "1" Then
                    MsgBox("Le code conventionnel " & rs.Fields("codconventionnel").Value & " est invalide pour un Centre de Santé : seule la valeur 1 est acceptée")
                    GoTo finanormale
                End If

                structures_publiques_cps.situcps(situation).Fields(14) = rs.Fields("zonetarifaire").Value
                structures_publiques_cps.situcps(situation).Fields(12) = rs.Fields("codconventionnel").Value
                structures_publiques_cps.situcps(situation).Fields(15) = rs.Fields("zoneik").Value
                structures_publiques_cps.situcps(situation).Fields(16) = rs.Fields("agrement1").Value
                structures_publiques_cps.situcps(situation).Fields(13) = rs.Fields("specialite").Value

                ' Only this path returns 0; with more than one matching row nothing is copied and
                ' -1 comes back without a message.
                structures_publiques_cps.modecentredesante = True
                charge_cps_CS = 0
            End If
            rs.Close()
            rs = Nothing
        End If

finanormale:
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If

    End Function

    ''' <summary>
    ''' Normalises a freshly parsed situation. Names and the structure name are passed through
    ''' ucasejc. Fields 14 and 15 are written with two digits and fields 12 and 16 with at least
    ''' one, and non-numeric text becomes zeros. For example a field 15 of "9" becomes "09" and a
    ''' blank field 14 becomes "00", which is the form cpsremplacantouCS compares against.
    ''' </summary>
    Public Sub controle_carte_cps(ByRef cpsind As Integer)
        ' The three DoEvents calls let the interface process pending messages between blocks.
        Application.DoEvents() : Application.DoEvents() : Application.DoEvents()
        bloc1cps.Fields(5) = ucasejc(bloc1cps.Fields(5))
        bloc1cps.Fields(6) = ucasejc(bloc1cps.Fields(6))
        structures_publiques_cps.situcps(cpsind).Fields(7) = ucasejc(structures_publiques_cps.situcps(cpsind).Fields(7))
        If IsNumeric(structures_publiques_cps.situcps(cpsind).Fields(14)) Then structures_publiques_cps.situcps(cpsind).Fields(14) = VB6.Format(Val(structures_publiques_cps.situcps(cpsind).Fields(14)), "00") Else structures_publiques_cps.situcps(cpsind).Fields(14) = "00"
        If IsNumeric(structures_publiques_cps.situcps(cpsind).Fields(12)) Then structures_publiques_cps.situcps(cpsind).Fields(12) = VB6.Format(Val(structures_publiques_cps.situcps(cpsind).Fields(12)), "0") Else structures_publiques_cps.situcps(cpsind).Fields(12) = "0"
        If IsNumeric(structures_publiques_cps.situcps(cpsind).Fields(15)) Then structures_publiques_cps.situcps(cpsind).Fields(15) = VB6.Format(Val(structures_publiques_cps.situcps(cpsind).Fields(15)), "00") Else structures_publiques_cps.situcps(cpsind).Fields(15) = "00"
        'zoneik dans la carte de la forme 3 > 3 (utilise autre chose ...)
        If IsNumeric(structures_publiques_cps.situcps(cpsind).Fields(16)) Then structures_publiques_cps.situcps(cpsind).Fields(16) = VB6.Format(Val(structures_publiques_cps.situcps(cpsind).Fields(16)), "0") Else structures_publiques_cps.situcps(cpsind).Fields(16) = "0" 'degagement conjoncturel
    End Sub


    ''' <summary>
    ''' Shows any negative return except -4; in the block loops a negative return also ends the
    ''' reading, so the final return can show this message.
    ''' </summary>
    Public Sub TrapError(ByRef l As Integer)
        If l < 0 And l <> -4 Then
            MsgBox("La fonction a renvoyé la valeur " & l)
        End If
    End Sub

    ''' <summary>
    ''' Loads the specialty label and the excluparc flag for the current situation; the care-path
    ''' flag is the negation of excluparc, and a missing specialty gives an empty label and False.
    ''' </summary>
    Public Sub detlibspe()
        Dim requetelibspe As Object
        requetelibspe = "select libelle, excluparc from specialites where code= " & Trim(Str$(CDbl(situcps(situec).Fields(13)))) & ""
        snapspe = bdd.OpenRecordset(requetelibspe, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (snapspe.EOF And snapspe.BOF) Then
            libspe = snapspe.Fields("libelle").Value
            psconcerneparcours = Not snapspe.Fields("excluparc").Value
        Else
            psconcerneparcours = False
            libspe = ""
        End If
        snapspe.Close()
    End Sub
    ''' <summary>
    ''' Maps a specialty code to a one-letter type: 50 gives "H", 24 to 29 "A", 38 to 40 "B",
    ''' anything else "R"; for example 26 gives "A" and 21 gives "R".
    ''' </summary>
    Public Function dettypps(ByVal specia As Short) As String
        If IsNumeric(specia) = True Then
            Select Case specia
                Case 50
                    dettypps = "H"
                Case 24 To 29
                    dettypps = "A"
                Case 38 To 40
                    dettypps = "B"
                Case Else
                    dettypps = "R"
            End Select
        Else
            dettypps = ""
        End If
    End Function


    ''' <summary>
    ''' Waits until the card in the reader belongs to the practitioner for billing id codecps. The
    ''' national id is looked up from the first eight characters of codecps, and the card is then
    ''' reread until identity field 2 equals it. Returns -1 on a match and 0 if the id is unknown or
    ''' the user cancels. Both the identity block (1) and the first situation block (2) must be
    ''' returned for the id to be read.
    ''' </summary>
    Public Function InsererCPS(ByRef codecps As Object, ByRef nomprat As Object) As Short
        Dim buffer1 As New VB6.FixedLengthString(32000)
        Dim buffer2 As New VB6.FixedLengthString(32000)
        Dim retour1 As Integer

        Dim retour1mn As Integer
        Dim identifiant As String
        Dim snapps As DAO.Recordset
        Dim sqlps As String

        ' Only the first returned row's noidentnat is used if several practitioner rows share the
        ' billing id.
        sqlps = "SELECT DISTINCTROW praticien.noidentnat, praticien.cleidentnat From praticien WHERE (((praticien.noidentfac)='" & Replace(VB.Left(codecps, 8), "'", "''") & "'));"
        snapps = bdd.OpenRecordset(sqlps)

        If snapps.EOF = True Then
            MsgBox("Impossible de trouver le numéro de CPS correspondant à la situation de facturation '" & codecps & "'. Les télétransmissions pour cette situation ne seront pas effectuées.", MsgBoxStyle.Exclamation, "TransCAM")
            InsererCPS = 0
            Exit Function
        End If
        Dim numcps As Object = snapps.Fields("noidentnat").Value
        snapps.Close()

        Dim fin As Short
        Dim resultat As Short
        fin = -1
        resultat = 0
        Dim paramcrypt As Object = codepin

        Do
            retour1 = Fisisv32.FISISV_LireCartePS(G_resCPS, G_resVitale, CStr(paramcrypt))
            If retour1 = 0 Then
                accesAdr.lireCartePS(G_resCPS, G_resVitale, paramcrypt)
            End If
            Application.DoEvents()
            buffer1.Value = New String(" "c, 32000)
            retour1 = Fisisv32.FISISV_RecupStruct(0, buffer1.Value, 32000)
            retour1mn = Fisisv32.FISISV_RecupStruct(1, buffer2.Value, 32000)

            If retour1 = 1 And retour1mn = 2 Then

                identifiant = SSVBuffer2Bloc(buffer1.Value).Fields(2)

            Else

                identifiant = ""

                ' After a failed read the PIN argument becomes Chr(0) for every later attempt.
                paramcrypt = Chr(0)

            End If

            If identifiant = numcps Then

                fin = 0
                resultat = -1

            Else

                ' The cursor is set to default while the dialog waits for the user, then back to
                ' the wait cursor for the next read.
                Cursor.Current = System.Windows.Forms.Cursors.Default

                Dim rep As Short

                rep = MsgBox("Insérez la carte CPS numéro " & numcps & " (" & nomprat & ") et appuyez sur le bouton 'réessayer'", MsgBoxStyle.RetryCancel, "TransCAM")
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                If rep = MsgBoxResult.Cancel Then
                    fin = 0
                    resultat = 0
                End If

            End If
        Loop While fin = -1
        InsererCPS = resultat
    End Function
    ''' <summary>
    ''' Same wait-for-card loop as InsererCPS, but it compares identity field 2 directly with the
    ''' given noadeli, with no database lookup.
    ''' </summary>
    Public Function InsererCPS_v2(ByRef noadeli As Object, ByRef nomprat As Object) As Short
        Dim buffer1 As New VB6.FixedLengthString(32000)
        Dim buffer2 As New VB6.FixedLengthString(32000)
        Dim retour1, retour1mn As Integer
        Dim identifiant As String

        Dim idToControl As Object = noadeli
        Dim fin As Short
        Dim resultat As Short
        fin = -1
        resultat = 0
        Dim paramcrypt As Object = codepin

        Do
            retour1 = Fisisv32.FISISV_LireCartePS(G_resCPS, G_resVitale, CStr(paramcrypt))
            If retour1 = 0 Then
                accesAdr.lireCartePS(G_resCPS, G_resVitale, paramcrypt)
            End If
            Application.DoEvents()
            buffer1.Value = New String(" "c, 32000)
            retour1 = Fisisv32.FISISV_RecupStruct(0, buffer1.Value, 32000)
            retour1mn = Fisisv32.FISISV_RecupStruct(1, buffer2.Value, 32000)

            If retour1 = 1 And retour1mn = 2 Then
                identifiant = SSVBuffer2Bloc(buffer1.Value).Fields(2)
            Else
                identifiant = ""
                paramcrypt = Chr(0)
            End If

            If identifiant = idToControl Then
                fin = 0
                resultat = -1
            Else

                Cursor.Current = System.Windows.Forms.Cursors.Default

                Dim rep As Short

                rep = MsgBox("Insérez la carte CPS numéro " & idToControl & " (" & nomprat & ") et appuyez sur le bouton 'réessayer'", MsgBoxStyle.RetryCancel, "TransCAM")
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                If rep = MsgBoxResult.Cancel Then
                    fin = 0
                    resultat = 0
                End If

            End If
        Loop While fin = -1
        InsererCPS_v2 = resultat
    End Function

    ''' <summary>
    ''' Returns True unless the specialty is 38, 39, 40, 50, 30 or 51, which are refused except when
    ''' testCNDA is set, or 99, which is always refused; a message is shown in each refused case.
    ''' </summary>
    Public Function verifspecialitevalide(ByRef specialite As Object) As Boolean
        verifspecialitevalide = True

        '1/la specialite est validée

        If specialite = 38 Or specialite = 39 Or specialite = 40 Or specialite = 50 Or specialite = 30 Or specialite = 51 Then
            '38-39-40:infirmière/masseur-kiné/orthophoniste on n'accepte plus la facturation via Transcam
            '50:orthoptiste pas encore de tarifs affectés pour lui.
            If testCNDA Then
                MsgBox("Le logiciel TransCAM n'est pas encore agréé pour votre spécialité" & vbLf & vbCr & "Vous ne pouvez pas utiliser cette carte CPS" & vbLf & vbCr & "Mais comme vous êtes le CNDA on accepte quand même")
            Else
                MsgBox("Le logiciel TransCAM n'est pas encore agréé pour votre spécialité" & vbLf & vbCr & "Vous ne pouvez pas utiliser cette carte CPS")
                verifspecialitevalide = False
            End If
        End If
        'specialite 30: encore en contentieux donc devrait etre toujours 19 dans la feuille .ini
        'specialite 51: transcam ne traite pas encore les demandes des orthophonistes via la CPS, il faut aller dans l'OPTIC les traiter.
        'specialité 19 assituant / aide soignant : il peuvent faire une facturation via les actes de la CCAM directement
        If specialite = 99 Then
            MsgBox("Spécialité 99 : Vous etes soit remplacant soit Centre de santé mais vous ne devriez pas passer par là ... " & vbLf & vbCr & "Vous ne pouvez pas utiliser cette carte CPS")
            verifspecialitevalide = False
        End If
    End Function


    ''' <summary>
    ''' Reads a card through the second CPS resource. As in lire_carte_ps, the retry loop gives up
    ''' after 10 attempts. Result 2 retries at once and result 3 clears codepin2 before retrying.
    ''' </summary>
    Public Sub lire_carte_ps2(ByRef contrtim As System.Windows.Forms.Timer, ByRef nouvelle_lecture As Boolean)
        Dim l As Integer
        Dim numero_essais As Integer
        nomcps2 = "####"
        nouvelle_lecture = False
        ' Only the absence of a reader stops it early: unlike lire_carte_ps, the Vitale and
        ' first-card read flags are not checked.
        If pasdelecteur Then Exit Sub

        Do
            numero_essais = numero_essais + 1
            If numero_essais > 10 Then
                structures_publiques_cps.enlecturecps2 = 0
                Exit Sub
            End If
            structures_publiques_cps.moderemplacement = 0
            structures_publiques_cps.enlecturecps2 = -1
            tb = New String(" "c, 64000)
            l = Fisisv32.FISISV_LireCartePS(G_resCPS2, G_resVitale, CStr(codepin2))
            If l = 0 Then
                accesAdr.lireCartePS(G_resCPS2, G_resVitale, codepin2)
            End If
            TrapError(l)
            Select Case controle_erreur_lecture_cps(l)
                Case 1
                    structures_publiques_cps.enlecturecps2 = False
                    Exit Sub
                ' Action 2 retries at once with no waiting loop.
                Case 2
                Case 3 'essai redemande confirm
                    codepin2 = Chr(0)
                Case Else
                    Exit Do
            End Select
        Loop
        If l = 0 Then  'commencer a traiter la carte cps
            tb = New String(" "c, 64000)
            ret = Fisisv32.FISISV_RecupStruct(0, tb, 64000)
            TrapError(ret)
            If ret = 1 Then
                structures_publiques_cps.bloc1cps2 = SSVBuffer2Bloc(tb)
                If structures_publiques_cps.bloc1cps2.FieldsCount > 4 Then
                    ' nomcps2 was set to "####" on entry, so any other holder name loads the
                    ' second card and sets nouvelle_lecture.
                    If ucasejc(structures_publiques_cps.bloc1cps2.Fields(5)) <> nomcps2 Then
                        charger_carte_ps2()
                        nouvelle_lecture = True
                    End If
                Else
                    MsgBox("carte bizarre.")
                End If
            End If
        End If
        structures_publiques_cps.enlecturecps2 = 0
    End Sub

    ''' <summary>
    ''' Reads up to ten situation blocks into situcps2 through the shared indbcps counter,
    ''' overwriting the value charger_carte_ps left there. With exactly one situation it selects it
    ''' as situec2 and registers it with enregcps2. With none or several, nothing is selected, and
    ''' no specialty or replacement checks are made.
    ''' </summary>
    Public Sub charger_carte_ps2()
        structures_publiques_cps.indbcps = 1
        Do
            tb = New String(" "c, 64000)
            ret = Fisisv32.FISISV_RecupStruct(structures_publiques_cps.indbcps, tb, 64000)
            TrapError(ret)
            If ret = 2 Then 'retour 2 = bloc 2
                structures_publiques_cps.situcps2(structures_publiques_cps.indbcps) = SSVBuffer2Bloc(tb)
                controle_carte_cps2(structures_publiques_cps.indbcps)
            Else
                If ret < 0 Then
                    Exit Do
                Else : MsgBox("bloc 2 retour différent ??")
                End If
            End If
            structures_publiques_cps.indbcps = structures_publiques_cps.indbcps + 1
        Loop Until structures_publiques_cps.indbcps > 10

        If structures_publiques_cps.indbcps = 1 Then
        ElseIf structures_publiques_cps.indbcps < 3 Then
            structures_publiques_cps.situec2 = 1
            enregcps2(structures_publiques_cps.situec2)
        End If
    End Sub

    ''' <summary>
    ''' Reads the praticien row for identtableprat and makes sure it holds a caisse number before
    ''' copying it to CaisseExecutant. An empty or zero value is asked from the user and saved. An
    ''' invalid answer stops the program after freeing reader resources.
    ''' </summary>
    Public Sub chargementcaissepraticien()
        Dim rsprat As DAO.Recordset
        Dim CaissePrefill As String
        Dim CaisseControle As String
        rsprat = bdd.OpenRecordset("select * from praticien where idps=" & identtableprat)
        ' The prefill is "349" in test or agreement mode, otherwise the first two characters of
        ' the billing id followed by "1"; for example an id starting "12" suggests "121".
        If RSStest Or encoursagrement Then
            CaissePrefill = "349"
        Else
            CaissePrefill = VB.Left(rsprat.Fields("noidentfac").Value, 2) & "1"
        End If
        If interface_entree_generale_librairie.NullDonneZero(rsprat.Fields("caisseexecutant")) = 0 Then
            CaisseControle = InputBox("Pour continuer, TransCAM a besoin de votre" & vbCrLf &
                      "numéro de Caisse Primaire d'Assurance Maladie." & vbCrLf & vbCrLf &
                      "Ce numéro sera stocké dans vos paramètres et " & vbCrLf &
                      "vous pourrez le modifier par la suite à l'aide" & vbCrLf &
                      "de l'écran d'options de TransCAM.", "TransCAM", CaissePrefill)
            CaisseControle = Trim(CaisseControle)
            ' Pressing Cancel in the InputBox gives an empty string, which fails the check and so
            ' also ends the program.
            If Not ControleCaissePraticien(CaisseControle) Then
                MsgBox("Le numéro de caisse CPAM indiqué n'est pas valide." &
                       "TransCAM doit être arrêté...", vbCritical, "TransCAM")
                Fisisv32.LibererResourcesAvantFermeture()
                rsprat.Close()
                Throw New System.Exception("numéro de caisse CPAM invalide")
            End If
            rsprat.Edit()
            rsprat.Fields("caisseexecutant").Value = Val(CaisseControle)
            rsprat.Update()
        End If
        CaisseExecutant = rsprat.Fields("caisseexecutant").Value
        rsprat.Close()
    End Sub

    Public Function ControleCaissePraticien(ByRef no As String) As Boolean
        ' The input must be exactly three digits, not zero.
        If Val(no) = 0 Or Not no Like "###" Then
            ControleCaissePraticien = False
        Else
            ControleCaissePraticien = True
        End If
    End Function

    ''' <summary>
    ''' Same normalisation as controle_carte_cps, applied to the second-card identity and situation
    ''' structures.
    ''' </summary>
    Public Sub controle_carte_cps2(ByRef cpsind As Integer)
        Application.DoEvents() : Application.DoEvents() : Application.DoEvents()
        bloc1cps2.Fields(5) = ucasejc(bloc1cps2.Fields(5))
        bloc1cps2.Fields(6) = ucasejc(bloc1cps2.Fields(6))
        structures_publiques_cps.situcps2(cpsind).Fields(7) = ucasejc(structures_publiques_cps.situcps2(cpsind).Fields(7))
        If IsNumeric(structures_publiques_cps.situcps2(cpsind).Fields(14)) Then structures_publiques_cps.situcps2(cpsind).Fields(14) = VB6.Format(Val(structures_publiques_cps.situcps2(cpsind).Fields(14)), "00") Else structures_publiques_cps.situcps2(cpsind).Fields(14) = "00"
        If IsNumeric(structures_publiques_cps.situcps2(cpsind).Fields(12)) Then structures_publiques_cps.situcps2(cpsind).Fields(12) = VB6.Format(Val(structures_publiques_cps.situcps2(cpsind).Fields(12)), "0") Else structures_publiques_cps.situcps2(cpsind).Fields(12) = "0"
        If IsNumeric(structures_publiques_cps.situcps2(cpsind).Fields(15)) Then structures_publiques_cps.situcps2(cpsind).Fields(15) = VB6.Format(Val(structures_publiques_cps.situcps2(cpsind).Fields(15)), "00") Else structures_publiques_cps.situcps2(cpsind).Fields(15) = "00"
        If IsNumeric(structures_publiques_cps.situcps2(cpsind).Fields(16)) Then structures_publiques_cps.situcps2(cpsind).Fields(16) = VB6.Format(Val(structures_publiques_cps.situcps2(cpsind).Fields(16)), "0") Else structures_publiques_cps.situcps2(cpsind).Fields(16) = "0" 'degagement conjoncturel
    End Sub
    ''' <summary>
    ''' Loads per-practitioner options for identtableprat into shared flags. With no row, CCAM and
    ''' NGAP are on and everything else off. Null columns get their own defaults, so for instance
    ''' utilisationSTS is True for a null column but False when the row is missing. modeTLA comes
    ''' from the general/TLA ini value and is forced off for a fixed list of specialties. The
    ''' monthly ceiling is recomputed afterwards.
    ''' </summary>
    Public Sub ChargementOptionsPraticien()
        Dim cpspraticien As DAO.Recordset
        Const wSection As String = "general"
        Const wParametre As String = "TLA"
        cpspraticien = bdd.OpenRecordset("select * from praticien where idps =" & identtableprat, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' An empty snapshot is detected with EOF alone, which is enough right after opening.
        If cpspraticien.EOF Then
            structures_publiques_cps.gestionCCAM = True
            structures_publiques_cps.gestionNGAP = True
            structures_publiques_cps.gestionExecutant = False
            utilisationSTS = False
            STSassistanceAuto = False
            STSaffichageInformation = False
            PSutilisationSTS = False
            traiterretours = False
            modeTLA = (0 <> GetPrivateProfileint(wSection, wParametre, 0, tcecini))
        Else
            If IsDBNull(cpspraticien.Fields("gestionCCAM").Value) Then
                structures_publiques_cps.gestionCCAM = True
            Else
                structures_publiques_cps.gestionCCAM = cpspraticien.Fields("gestionCCAM").Value
            End If

            If IsDBNull(cpspraticien.Fields("gestionNGAP").Value) Then
                structures_publiques_cps.gestionNGAP = True
            Else
                structures_publiques_cps.gestionNGAP = cpspraticien.Fields("gestionNGAP").Value
            End If
            If IsDBNull(cpspraticien.Fields("gestionExecutant").Value) Then
                structures_publiques_cps.gestionExecutant = False
            Else
                structures_publiques_cps.gestionExecutant = cpspraticien.Fields("gestionExecutant").Value
            End If

            ' utilisationSTS and PSutilisationSTS always receive the same value here.
            If IsDBNull(cpspraticien.Fields("utilisationSTS").Value) Then
                utilisationSTS = True
                PSutilisationSTS = True
            Else
                utilisationSTS = cpspraticien.Fields("utilisationSTS").Value
                PSutilisationSTS = cpspraticien.Fields("utilisationSTS").Value
            End If

            If IsDBNull(cpspraticien.Fields("STSassistanceAuto").Value) Then
                STSassistanceAuto = True
            Else
                STSassistanceAuto = cpspraticien.Fields("STSassistanceAuto").Value
            End If

            If IsDBNull(cpspraticien.Fields("STSaffichageinformation").Value) Then
                STSaffichageInformation = False
            Else
                STSaffichageInformation = cpspraticien.Fields("STSaffichageinformation").Value
            End If

            ' Any non-zero TLA value in the ini file turns the mode on before the specialty
            ' exclusions are applied.
            modeTLA = (0 <> GetPrivateProfileint(wSection, wParametre, 0, tcecini))
            Select Case cpspraticien.Fields("specialite").Value
                Case 6, 18, 19, 36, 37, 38, 44, 45, 74, 76, 78
                    modeTLA = False
            End Select

            ' traiterretours is read without a null check, unlike the other options.
            traiterretours = cpspraticien.Fields("traiterretours").Value
        End If
        cpspraticien.Close()
        mparcoursdesoins.determineplafondmtm()
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Makes sure the current specialty has its own rows in mutuelles4. When it has none, the
    ''' default rows (specialite null or 0 and no typepresta) are copied one by one. Each copy
    ''' receives every column except numero and is tagged with the specialty code.
    ''' </summary>
    Public Sub chargermutuellesspecialite()
        Dim requetemutu As String
        Dim snapmutu As DAO.Recordset
        Dim varchampmutu As Object
        Dim snapinsert As DAO.Recordset
        requetemutu = "select * from mutuelles4 where specialite=" & structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13)
        snapmutu = bdd.OpenRecordset(requetemutu, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If snapmutu.EOF And snapmutu.EOF Then 'la spé n'a pas de mutuelles personnalisées
            snapmutu.Close()
            snapmutu = Nothing
            requetemutu = "select * from mutuelles4 where (specialite is null or specialite=0) and (typepresta is null or typepresta='')" 'les spés n'ont pas leurs mutus dans la base : on recopie celles par defaut
            snapmutu = bdd.OpenRecordset(requetemutu, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If snapmutu.EOF And snapmutu.BOF Then
                MsgBox("Pas de complémentaires dans le standard. Il est recommandé d'importer la base de reference")
            Else
                MsgBox("Recopie des conventions complémentaires standard pour votre spécialité")
                ' The dynaset is opened on the specialty's rows, still empty at this point, only
                ' so AddNew can insert into mutuelles4.
                requetemutu = "select * from mutuelles4 where specialite=" & structures_publiques_cps.situcps(situec).Fields(13)
                snapinsert = bdd.OpenRecordset(requetemutu, DAO.RecordsetTypeEnum.dbOpenDynaset)
                While snapmutu.EOF = False
                    snapinsert.AddNew()
                    ' Columns are copied by name between two recordsets on the same table, so
                    ' every name exists on both sides.
                    For Each varchampmutu In snapmutu.Fields
                        If Not varchampmutu.Name = "numero" Then 'On garde le numéro de la connexion : important en particulier pour le 63 et occasionellement le 60 ? J'ai checké : pas vraiment important (09/2014)
                            snapinsert.Fields(varchampmutu.Name).Value = snapmutu.Fields(varchampmutu.Name).Value
                        End If
                    Next
                    snapinsert.Fields("specialite").Value = structures_publiques_cps.situcps(situec).Fields(13)
                    snapinsert.Update()
                    snapmutu.MoveNext()
                End While
                snapinsert.Close()
                snapinsert = Nothing
            End If
            snapmutu.Close()
            snapmutu = Nothing
        Else
            snapmutu.Close()
            snapmutu = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns True without checking when passerTestCPS is 1 in the ini file. A CPS whose PIN
    ''' session is active also returns True with no reread. Any other status asks for the PIN, rereads the card and
    ''' compares the holder name before and after.
    ''' </summary>
    Public Function verifierStatutCps() As Boolean
        ' Any value of passerTestCPS other than 1, including a missing key (default 0), keeps the
        ' check on.
        If declare32.GetPrivateProfileint("general", "passerTestCPS", 0, tcecini) <> 1 Then
            Select Case ServiceCommon.getCPS_Status()
                Case TLSi_AssertionLibrary.AssertionFactory.CPS_Status.CPS_ACTIVE
                Case TLSi_AssertionLibrary.AssertionFactory.CPS_Status.CPS_NON_PRESENTE, TLSi_AssertionLibrary.AssertionFactory.CPS_Status.CPS_CHANGED
                    MsgBox("Erreur la carte CPS n'est pas présente dans le lecteur ou la communication avec le lecteur a été perdue")
                    MsgBox("ATTENTION !! Vous DEVEZ relire votre carte CPS : ou bien passez en mode désynchronisé !!")
                    Return False
                Case Else
                    Dim NumCPS As String
                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    ' NumCPS keeps the upper-cased holder name from before the reread so a card
                    ' swap can be detected.
                    NumCPS = ucasejc(structures_publiques_cps.bloc1cps.Fields(5))
                    ' codepin is cleared before the PIN is asked again, so the reread uses the
                    ' newly entered code.
                    codepin = Chr(0)

                    interface_librairie.demanderCodePinSimple()

                    interface_librairie.lire_carte_ps_interface()
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    ' cpspresente or situec at 0 after the reread means no card was loaded or no
                    ' situation was selected.
                    If cpspresente = 0 Or situec = 0 Then
                        MsgBox("Erreur carte CPS : relisez la carte puis enregistrez à nouveau la feuille de soins")
                        MsgBox("ATTENTION !! Vous DEVEZ relire votre carte CPS : ou bien passez en mode désynchronisé !!")
                        Return False
                    End If
                    If situec And ucasejc(bloc1cps.Fields(5)) <> NumCPS Then
                        MsgBox("Erreur la carte CPS a été échangée : vérifiez puis enregistrez à nouveau la feuille de soins")
                        MsgBox("ATTENTION !! Vous DEVEZ relire votre carte CPS : ou bien passez en mode désynchronisé !!")
                        Return False
                    End If
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' Tells whether the care-sheet date falls within the recent-installation period counted from
    ''' datepreminstall. The period length comes from t18 rows with contexte 1 for specialty 0 or
    ''' the current one, taken as durval months of 30.45 days. For example, durval 6 gives 182.7
    ''' days, so a gap of up to 182 days returns True.
    ''' </summary>
    Public Function recemmentinstalle(ByVal dateFeuilleDeSoins As String) As Boolean
        Const requeteinstall As String = "select * from t18 where contexte=1 and (specialite=0 or specialite="
        Dim requetetot As String
        recemmentinstalle = False
        ' The specialty is formatted with two digits and the rows are sorted by specialty
        ' descending, so a specialty-specific row comes before the generic specialty 0 row and is
        ' the one used.
        requetetot = requeteinstall & VB6.Format(situcps(situec).Fields(13), "00") & ") " & "order by specialite desc"
        Dim snapintall As DAO.Recordset
        snapintall = bdd.OpenRecordset(requetetot, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' At least one of EOF or BOF is False exactly when the snapshot holds a row.
        If Not snapintall.EOF Or Not snapintall.BOF Then
            If IsDate(datepreminstall.Value) AndAlso IsDate(dateFeuilleDeSoins) Then
                ' A null durval counts as 0, so the limit becomes 0 days.
                If DateDiff(DateInterval.Day, CDate(datepreminstall.Value), CDate(dateFeuilleDeSoins)) < 30.45 * accesbd32.zerorsinull(snapintall.Fields("durval")) Then
                    recemmentinstalle = True
                End If
            End If
        End If
        snapintall.Close()
        snapintall = Nothing
    End Function

    ''' <summary>
    ''' Same computation as recemmentinstalle, using contexte 2 rows of t18 and the dateinstallsm
    ''' date.
    ''' </summary>
    Public Function sousmedicalisee(ByVal dateFeuilleDeSoins As String) As Boolean
        Const requetesm As String = "select * from t18 where contexte=2 and (specialite=0 or specialite="
        Dim requetetot As String
        sousmedicalisee = False
        requetetot = requetesm & VB6.Format(situcps(situec).Fields(13), "00") & ") " & "order by specialite desc"
        Dim snapsm As DAO.Recordset
        snapsm = bdd.OpenRecordset(requetetot, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not snapsm.EOF Or Not snapsm.BOF Then
            If IsDate(dateinstallsm.Value) AndAlso IsDate(dateFeuilleDeSoins) Then
                ' Whole days between the two dates are compared with durval months of 30.45 days,
                ' as in recemmentinstalle.
                If DateDiff(DateInterval.Day, CDate(dateinstallsm.Value), CDate(dateFeuilleDeSoins)) < 30.45 * accesbd32.zerorsinull(snapsm.Fields("durval")) Then
                    sousmedicalisee = True
                End If
            End If
        End If
        snapsm.Close()
        snapsm = Nothing
    End Function


End Module
