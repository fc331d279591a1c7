' Reads a Vitale card through the SESAM-Vitale services and turns each service return code into a
' user decision. controle_erreur_lecture_vitale maps a code to 0 (carry on), 1 (give up) or 2
' (read again), often by asking OK/Cancel. lire_carte_vitale calls FISISV_LireDroitsVitale, passes
' the code to that mapping, and jumps back to its dembis label while the answer is 2. It then
' fetches the insured block with FISISV_RecupStruct and either reloads the whole card or, for the
' same insured with a beneficiary already chosen, only that beneficiary's block. Module flags such
' as enlecturevit, pasdelecteur, cpspresente, lecteurperime and oklirevitale are shared with other
' code, and enlecturevit is cleared on each exit taken after it is set.
' recuperer_regime_caisse_adr pulls the regime and managing fund codes out of an XML response.
Imports System.Windows.Forms

Partial Module vbcartevitale


    'controle des erreurs survenues à la lecture de la carte vitale
    'résultat : 0=opération correctement effectuée
    '           1=erreur irréversible
    '           2=erreur réversible (déclencher une nouvelle lecture)
    Function controle_erreur_lecture_vitale(ByVal code As Integer, ByVal mode_desynchro As Boolean) As Short
        ' Stays 0 for any branch that does not assign it, for example code 61441 in desynchronised
        ' mode.
        Dim resultat As Short = 0
        Select Case code
            Case 0 'pas d'erreur
                resultat = 0
            Case 61441 'Carte CPS absente-mal présentée
                ' Everything after Then on this single line belongs to the Then part, so in
                ' desynchronised mode nothing is shown, cpspresente is left alone and 0 is
                ' returned. Otherwise Cancel gives 0 and OK gives 2.
                If Not mode_desynchro Then cpspresente = 0 : If MsgBox("Carte CPS absente ou mal introduite" & vbLf & vbCr & _
                                                                          "Vérifier si elle est bien introduite et recommencez la lecture de la carte VITALE", _
                                                                          MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then resultat = 0 Else resultat = 2
            ' Same message as 61441, but shown and cpspresente cleared whatever the mode.
            Case 61445 'Carte CPS absente-mal présentée
                cpspresente = 0
                If MsgBox("Carte CPS absente ou mal introduite" & vbLf & vbCr & _
                             "Vérifier si elle est bien introduite et recommencez la lecture de la carte VITALE", _
                                                                          MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then resultat = 0 Else resultat = 2
            Case 61442 'Carte CPS bloquée
                cpspresente = 0
                If MsgBox("Carte CPS bloquée" & vbLf & vbCr & _
                             "Votre carte est inutilisable tant qu'elle n'a pas été remise en état", _
                                                                          MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then resultat = 0 Else resultat = 2
            Case 61443 'Code porteur erroné
                cpspresente = 0
                If MsgBox("Code porteur carte CPS erroné" & vbLf & vbCr & _
                             "Entrez à nouveau ce code et recommencez la lecture de la carte VITALE", _
                                                                          MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                    resultat = 0
                Else
                    ' Before the retry, the PIN is asked again, unless the session is already
                    ' marked as having no reader.
                    If Not pasdelecteur Then interface_librairie.demanderCodePinSimple()
                    resultat = 2
                End If
            Case 61444, 61447 'Carte CPS non valide ou Date incorrect
                cpspresente = 0
                If MsgBox("Carte CPS non valide" & vbLf & vbCr & _
                             "Vérifier si elle est bien introduite et recommencez la lecture de la carte VITALE" & vbLf & vbCr & _
                             "Si le problème persiste, vérifiez la date du lecteur ou contactez votre assistance technique", _
                                                                          MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then resultat = 0 Else resultat = 2
            ' Code 61457 is silent and irreversible, except during a manual date read, where the
            ' user may retry.
            Case 61457  'vitale absente
                If lecturemanuellevitale Then 'libellé spécifique pour la lecture manuelle de la date
                    If MsgBox("Carte vitale absente" & vbLf & vbCr & _
                             "Vérifier si elle est bien introduite et recommencez", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        resultat = 1
                    Else : resultat = 2
                    End If
                Else : resultat = 1
                End If
            Case 61461 'vitale absente
                If MsgBox("Carte vitale absente" & vbLf & vbCr & _
                          "Vérifier si elle est bien introduite et recommencez", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 1
            ' For the exemption-date anomalies 61463 and 61464, Cancel returns 0, so the caller
            ' continues instead of aborting. Because rep is then not 0, lire_carte_vitale takes
            ' its card-removal path.
            Case 61463 'Date début ou fin TM de l'assuré erronée
                If MsgBox("Anomalie dans la date d'exonération TM de l'assuré" & vbLf & vbCr & _
                          "Vérifier si elle est bien introduite et recommencez" & vbLf & vbCr & _
                          "Si le problème persiste, la carte VITALE doit être hors d'usage", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 0
            Case 61464 'Date debut ou fin TM du bénéficiaire erronée
                If MsgBox("Anomalie dans la date d'exonération TM du bénéficiaire" & vbLf & vbCr & _
                          "Vérifier si elle est bien introduite et recommencez" & vbLf & vbCr & _
                          "Si le problème persiste, la carte VITALE doit être hors d'usage", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 0
            Case 61478 'cohérences entre les cartes SESAM et vitale non trouvées
                If MsgBox("Les cartes VITALE et CPS sont incompatibles" & vbLf & vbCr & _
                    "Une des cartes est carte de test et l'autre réelle", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 0
            Case 61489 'Délai saisie code porteur dépassé
                If MsgBox("Le délai de saisie du code porteur a été dépassé" & vbLf & vbCr & _
                          "Maximum 2 minutes pour saisir ce code sur le clavier du lecteur", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 0
            Case 61460 'vitale illisible
                If MsgBox("Carte VITALE introduite à l'envers" & vbLf & vbCr & "OU défaut de personnalisation de la carte VITALE" & vbCrLf & _
                          "OU date de fin de validité de la carte atteinte" & vbLf & vbCr & vbCrLf & _
                    "Si elle n'a pas été introduite à l'envers, cette carte n'est pas utilisable." & vbLf & vbCr & _
                    "Vous pouvez aussi facturer en mode dégradé", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 1
            Case 61462 'Code régime AMO de la carte VITALE non géré
                MsgBox("Code régime assurance maladie de la carte VITALE non géré" & vbLf & vbCr & _
                               "Cette carte est inutilisable tant que les services SESAM-VITALE n'ont pas intégré ce régime", MsgBoxStyle.OkOnly)
                resultat = 1
            ' When lecteurperime is already set, the code is read as lot securing in progress.
            ' Otherwise the user is offered compatibility mode: OK sets lecteurperime and retries,
            ' so a second 61474 shows the lot message. Cancel sets pasdelecteur, which makes later
            ' lire_carte_vitale calls return at their first guard.
            Case 61474 'sécurisation des lots en cours
                If lecteurperime = True Then
                    If MsgBox("Sécurisation d'une série de lots en cours" & vbLf & vbCr & _
                        "Attendez la fin de cette action et recommencez la lecture", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 1
                Else
                    If MsgBox("Votre lecteur ne contient pas la bonne version du logiciel Sesam-Vitale. Vous devez charger une version plus récente de ce logiciel." & vbNewLine & vbNewLine & "Voulez-vous continuer en mode 'Compatibilité avec ancien lecteur périmé' ?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "TransCAM") <> MsgBoxResult.Cancel Then
                        resultat = 2
                        lecteurperime = True
                    Else
                        resultat = 1
                        pasdelecteur = True
                    End If
                End If
            Case 61488 'Erreur lecteur de cartes
                If MsgBox("Erreur lecteur de cartes" & vbLf & vbCr & _
                          "Vérifier si la carte est bien introduite et recommencez", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 1
            Case 61680 'Droits mutuelle et droits AMC sur la même carte
                MsgBox("Cette carte contient à la fois des périodes de droits mutuelle et des périodes de droits AMC : il est impossible de l'utiliser.", MsgBoxStyle.OkOnly) : resultat = 1
            Case 61695 'Lecteur de cartes non initialisé ou changer de lecteur
                ' OK retries the read; Cancel ends it as an irreversible error does.
                If MsgBox("Message lecteur de cartes incohérent" & vbLf & vbCr & _
                            "Eteignez le lecteur puis mettez-le sous tension, et attendez le message ATTENTE ORDRE", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 1
            Case 61697 'Lecteur de cartes non configuré
                MsgBox("Le lecteur n'est pas installé correctement", MsgBoxStyle.OkOnly) : resultat = 1
            ' No choice is offered here: 2 is returned after the message, so the caller reads
            ' again every time this code comes back.
            Case 63504 '0xF830.Bloc ne contenant aucun champ dans la zone de mémoire en entrée
                MsgBox("Bloc ne contenant aucun champ dans la zone de mémoire en entrée" & vbLf & vbCr, MsgBoxStyle.OkOnly) : resultat = 2
            Case 65280 'Demander manip du lecteur
                If MsgBox("Le lecteur de carte est en mode sécurisation des lots" & vbLf & vbCr & _
                           "Attendez la fin de cette action et recommencez la lecture", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 1
            Case 65313 'Code de la carte CPS non identifié
                MsgBox("Lecture Vitale : Code de la carte CPS non identifié, relisez la carte CPS", MsgBoxStyle.OkOnly) : resultat = 1
            Case 99999 'erreur interne FISISV32
                MsgBox("Erreur interne aux services FISISV32", MsgBoxStyle.OkOnly) : resultat = 1
            ' Select Case takes the first matching case, so 65313 and 99999 are handled above and
            ' never reach here. A code such as 65300 lands here.
            Case Is > 65280
                If MsgBox("Erreur interne aux services SESAM-vitale", MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 1
            Case Else 'autres erreurs
                ' Str puts a leading space before a positive number, so the text reads like
                ' "Erreur  1234".
                If MsgBox("Erreur " & Str(code), MsgBoxStyle.OkCancel) <> MsgBoxResult.Cancel Then resultat = 2 Else resultat = 1
        End Select
        ' Return value consumed by lire_carte_vitale: 0 lets processing continue, 1 ends the read,
        ' 2 jumps back to dembis.
        controle_erreur_lecture_vitale = resultat
    End Function

    ''' <summary>
    ''' dateFeuilleDeSoin must parse as a date, or the sub shows a message and returns. timer_vitale
    ''' may be Nothing, and every use of it is guarded.
    ''' </summary>
    Sub lire_carte_vitale(ByRef timer_vitale As System.Windows.Forms.Timer, ByVal dateFeuilleDeSoin As String, ByVal mode_desynchro As Boolean)
        'La fonction retrouve la carte vitale associée à la carte CPS inserée dans
        '  le lecteur,la charge en mémoire et affiche ses données principales
        Dim Date_navig As Date
        Dim dernier_bloc As Short
        Dim numero_bloc As Short
        ' 255-character buffer filled by GetPrivateProfileString; only the first longu characters
        ' are meaningful.
        Dim champ As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(255)
        Dim longu As Integer
        Dim rep As Integer
        Dim resuvit As Integer
        Dim dt As String

        Dim nrep As Integer
        Dim auj As String

        ' Returns without touching any state when a Vitale or CPS read is already running, when no
        ' reader is in use, or when situec is 0.
        If enlecturevit Or enlecturecps Or pasdelecteur Or situec = 0 Then Exit Sub 'ne pas parasiter une lecture en cours ou sans lecteur ou déjà faite
        facfse.ident.fsesansvitale = False
        ' Both dates are reset to the OLE Automation base date (30 December 1899) before each
        ' read.
        datelecturesiperime1 = System.DateTime.FromOADate(0)
        datelecturesiperime2 = System.DateTime.FromOADate(0)
        ' Set early so that a nested call, for example a timer tick during the DoEvents below,
        ' stops at the guard above.
        enlecturevit = True

        Cursor.Current = Cursors.WaitCursor

        If encoursagrement And IsDate(dateFeuilleDeSoin) Then
            Date_navig = dateFeuilleDeSoin
        Else
            Date_navig = Now
        End If

        ' demande de la date de référence de la carte ou renvoi de la date de référence saisie sur TRANSCAM pour vérif
        If IsDate(dateFeuilleDeSoin) Then
            If Not IsDate(facfse.ident.datpres) Then
                Date_navig = dateFeuilleDeSoin
            Else
                Date_navig = facfse.ident.datpres
            End If
        Else
            MsgBox("Date de la feuille de soins non numérique")
            enlecturevit = False
            Exit Sub
        End If

        ' Test mode is driven by the ini option vitaleforceeentest = 1. The Vitale test-file
        ' entries in sesamini are cleared. A first read with date_de_reference_AMO then looks up
        ' the card serial number as a section of cartest.ini, and any "fichier" value found is
        ' written back as the test file.
        If declare32.GetPrivateProfileint("options", "vitaleforceeentest", 0, tcecini) = 1 Then
            nrep = declare32.WritePrivateProfileString("testssv", "numerofichiervitale", "0", sesamini)
            nrep = declare32.WritePrivateProfileString("testssv", "nomfichiervitale1", "", sesamini)
            'conversion de la date au format des services SESAM-Vitale (attention pas au format français !!)
            auj = Microsoft.VisualBasic.Compatibility.VB6.Support.Format(date_de_reference_AMO, "yyyymmdd")

            ' Date passed as yyyymmdd, the format the services expect, not the French day-first
            ' order.
            rep = FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, auj)
            chargerconstcommedroitsvitaleunquarante()
            TrapError(rep)
            ' Only a 0/0 outcome is acted on here. A retry answer does not loop in this block; the
            ' main read below runs anyway.
            resuvit = controle_erreur_lecture_vitale(rep, mode_desynchro)
            If rep = 0 And resuvit = 0 Then
                tbv = Space(64000)
                ret = FISISV_RecupStruct(0, tbv, 64000)
                TrapError(ret)
                ' FISISV_RecupStruct returns the kind of block read into tbv; only the insured
                ' block is decoded.
                If (ret = VITALE_NO_BLOC_ASSURE) Then
                    VITALE.assure = InterfaceSSV.SSVBuffer2Bloc(tbv)
                    If (VITALE.assure.FieldsCount > 2) Then
                        champ.Value = Space(255)
                        longu = declare32.GetPrivateProfileString(VITALE.assure.Fields(VITALE_NUMERO_SERIE), "fichier", "", champ.Value, 255, "cartest.ini")
                        ' longu is the number of characters copied, so an absent section gives an
                        ' empty string and nothing is written.
                        If Left(champ.Value, longu) <> "" Then
                            nrep = declare32.WritePrivateProfileString("testssv", "numerofichiervitale", "1", sesamini)
                            nrep = declare32.WritePrivateProfileString("testssv", "nomfichiervitale1", Left(champ.Value, longu), sesamini)
                        End If
                    End If
                End If
            End If
        End If

' Retry target. The flag and the date are set again on each pass, so a new date from
' getDateLectureVitale is used after a retry.
dembis:
        enlecturevit = True
        dt = ""
        Date_navig = interface_entree_vitale.getDateLectureVitale(dt)

        ' conversion de la date au format des services SESAM-Vitale (attention pas au format français !!)
        rep = FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, Microsoft.VisualBasic.Compatibility.VB6.Support.Format(Date_navig, "yyyymmdd"))

        ' Code 1024 gets exactly one extra attempt after pending messages are processed; the
        ' second result is used whatever it is.
        If rep = 1024 Then
            System.Windows.Forms.Application.DoEvents()
            Log("Erreur 1024 sur Lire_carte_VITALE")
            rep = FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, Microsoft.VisualBasic.Compatibility.VB6.Support.Format(Date_navig, "yyyymmdd"))

        End If

        ' The constant set loaded depends on whether the reader is flagged lecteurunquarante.
        If lecteurunquarante Then
            chargerconstcommedroitsvitaleunquarante()
        Else
            chargerconstcommedroitsvitale()
            chargerconstcompunquarante()
        End If
        datelecturevitale = Date_navig
        ' Cursor restored before the mapping, so its message boxes appear with the normal cursor.
        Cursor.Current = System.Windows.Forms.Cursors.Default
        TrapError(rep)
        resuvit = controle_erreur_lecture_vitale(rep, mode_desynchro)
        Select Case resuvit
            Case 0
            ' On an irreversible error, oklirevitale is set to 0, not -1, and the card data is
            ' removed.
            Case 1 : enlecturevit = False : oklirevitale = 0 : enleve_vitale() : Exit Sub 'erreur irréversible
            ' No retry limit in this sub: the loop ends only when the mapping returns 0 or 1.
            Case 2 : GoTo dembis 'erreur réversible
        End Select

        ' 61441 is let through: in desynchronised mode, or after Cancel, the mapping returns 0 for
        ' it and the Vitale data is still fetched. Other codes that map to 0, such as 61463 after
        ' Cancel, go to the removal branch.
        If ((rep = 0 Or rep = 61441)) Then
            'les cartes vitale et cps sont présentes
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' The buffer is sized to the length passed to FISISV_RecupStruct, so the call has
            ' 64000 characters to write into.
            tbv = Space(64000)
            ret = FISISV_RecupStruct(0, tbv, 64000)
            Cursor.Current = System.Windows.Forms.Cursors.Default
            TrapError(ret)
            If (ret = VITALE_NO_BLOC_ASSURE) Then

                'la lecture du bloc assuré s'est bien passée
                VITALE.assure = InterfaceSSV.SSVBuffer2Bloc(tbv)
                ' Fewer than three fields means the block lacks the serial number, and the card is
                ' reported with a bare message only.
                If (VITALE.assure.FieldsCount > 2) Then

                    ' A card in opposition is removed and the timer stopped, so it is not polled
                    ' again automatically. oklirevitale -1 marks the refusal.
                    If carte_en_opposition() Then
                        'la carte vitale est en oposition on la refuse !
                        enlecturevit = False
                        oklirevitale = -1

                        enleve_vitale()
                        If Not timer_vitale Is Nothing Then
                            timer_vitale.Enabled = False
                        End If
                        MsgBox("   ATTENTION   " & vbLf & vbCr &
                         "Cette carte VITALE est déclarée en OPPOSITION !" & vbLf & vbCr &
                           "Elle ne peut être utilisée !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, "Lire carte VITALE")

                        Exit Sub
                    End If

                    ' on n'a pas le même assuré : on charge la carte vitale
                    If (VITALE.assure.Fields(VITALE_NUMERO_IMMAT) <> identvit) Or Not vitale_presente Then
                        forclost = -1
                        charger_carte_vitale()
                        oklirevitale = 0
                    Else
                        'on a le meme assuré
                        If (benec > 0) Then
                            dernier_bloc = 0
                            numero_bloc = 0
                            Do
                                numero_bloc = numero_bloc + 1
                                tbv = Space(64000)
                                ret = FISISV_RecupStruct(numero_bloc, tbv, 64000)
                                TrapError(ret)
                                If (ret = VITALE_NO_BLOC_BENEFICIAIRE) Then
                                    dernier_bloc = dernier_bloc + 1
                                End If
                            Loop Until ((ret < 0) Or (dernier_bloc = benec))
                            ' The loop ended on a negative code before the benec-th beneficiary
                            ' was found. The read fails with oklirevitale -1, and the card data is
                            ' left in place.
                            If (ret <> VITALE_NO_BLOC_BENEFICIAIRE) Then
                                MsgBox("Erreur de lecture carte vitale")
                                enlecturevit = False
                                oklirevitale = -1
                                Exit Sub
                            Else
                                VITALE.benef(benec) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                                ' The refreshed beneficiary block is checked first. Incorrect data
                                ' makes the whole card unusable for billing, so it is removed.
                                If Not controle_donnees_vitale(benec) Then
                                    enlecturevit = False
                                    oklirevitale = -1
                                    enleve_vitale()
                                    MsgBox("   ATTENTION ! " & vbLf & vbCr &
                                   "Cette carte VITALE comporte des données incorrectes, vous ne pouvez pas facturer avec !" & vbLf & vbCr &
                                   "Veuillez mettre à jour la carte !", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel, "Lire carte VITALE")
                                    Exit Sub
                                End If
                            End If
                            ' Only the selected beneficiary's data is reloaded; the rest of the
                            ' loaded card stays as it was.
                            charger_donnees_vitale(benec)
                            oklirevitale = 0
                        Else
                            forclost = -1
                            charger_carte_vitale()
                            oklirevitale = 0
                        End If
                    End If
                Else : MsgBox("carte bizarre ") 'pas le numéro de série de la carte
                End If
            Else

                'on n'a pas le bloc assuré
                If Not timer_vitale Is Nothing Then timer_vitale.Interval = timercourtvit
            End If
        Else
            ' Any other return code removes the card and marks the read as failed with -1.
            enleve_vitale()
            If Not timer_vitale Is Nothing Then timer_vitale.Interval = timercourtvit
            oklirevitale = -1
        End If
        Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Cleared on the normal path so the guard at the top lets the next read through.
        enlecturevit = False
    End Sub


    ''' <summary>
    ''' regime and caisse receive their values through ByRef. Both start empty, so a response
    ''' without the expected nodes leaves them empty.
    ''' </summary>
    Sub recuperer_regime_caisse_adr(ByRef reponseNode As System.Xml.XmlNode, ByRef regime As String, ByRef caisse As String)

        'Nodes importants (regime,caisse)
        ' BeneficiaireDeSoins.Assure.OrganismeAMO.CodeRegimeCodeCaisseGestionnaire /CodeRegime
        'le code centre payeur qui serà utilisé pour la caisse et le code du regime pour le regime

        regime = ""
        caisse = ""

        ' Walks BeneficiaireDeSoins, then Assure, then OrganismeAMO. Names are compared by
        ' LocalName, so namespace prefixes do not matter. If several matching nodes exist, the
        ' last one read wins.
        For Each node As System.Xml.XmlNode In reponseNode.ChildNodes
            If node.LocalName = "BeneficiaireDeSoins" Then
                For Each nodeassure As System.Xml.XmlNode In node.ChildNodes
                    If nodeassure.LocalName = "Assure" Then
                        For Each nodeorgamo As System.Xml.XmlNode In nodeassure.ChildNodes
                            If nodeorgamo.LocalName = "OrganismeAMO" Then
                                For Each nodeorgamovaleurs As System.Xml.XmlNode In nodeorgamo.ChildNodes

                                    ' Only this last level is compared without regard to case; the
                                    ' parent element names must match exactly.
                                    Select Case nodeorgamovaleurs.LocalName.ToUpper
                                        Case "CODEREGIME"
                                            regime = nodeorgamovaleurs.InnerText


                                        Case "CODECAISSEGESTIONNAIRE"
                                            caisse = nodeorgamovaleurs.InnerText

                                    End Select

                                Next
                            End If
                        Next

                    End If
                Next
            End If
        Next
    End Sub


End Module
