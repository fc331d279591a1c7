' Builds the lists of choices shown for each detail field of a CCAM act line, and filters them by
' the act, activity, dates and modifiers already entered. Fixed lists are written in code, while
' activities, phases, modifiers, grouping codes and association codes come from Fisisv32 reference
' tables. Each table read follows the same order: open the input zone, fill it from a GroupeSV
' buffer, query a named table for a reference date, then fetch result records by increasing index.
' getListeChoix uses getModificateursCompatibles to read the modifiers allowed for the act and RC3
' to look a candidate up in that list. Each entry carries a label, a code and a flag, which the
' code's own comments treat as whether the choice can be entered.
Imports Microsoft.VisualBasic.Compatibility

Partial Module mControlesCCAM

    ''' <summary>
    ''' Returns the choices for the one field named by typeChoix. erreur is only ever set to True
    ''' here and never cleared, so the caller must reset it before each call. On a table error the
    ''' entries built so far are returned with erreur set. datePrestation must be a string CDate can
    ''' read. dateReference is passed unchanged to the table queries, and the association case reads
    ''' it by position: year in characters 1–4, month in 5–6, day in 7–8.
    ''' </summary>
    Public Function getListeChoix(ByRef erreur As Boolean, ByVal typeChoix As structures_publiques_fse.typeChoixDetails, ByVal datePrestation As String, ByVal dateReference As String, ByVal nomActeCcam As String, ByVal code_activite As String, ByVal pActe As String, ByVal pActivite As String, ByVal mod1 As String, ByVal mod2 As String, ByVal mod3 As String, ByVal mod4 As String) As List(Of structures_publiques_fse.choixDetail)
        Dim GSV As New GroupeSV
        Dim X, I As Integer
        Dim Reponsestr As String = ""
        ' Both arrays are filled from index 1 upward, so index 0 is never used.
        Dim TableauCodeModActe() As mdetailCCAM.tcodelib = Nothing
        Dim ModActeUn() As mdetailCCAM.tcodelib = Nothing
        Dim ListeChoix As New List(Of structures_publiques_fse.choixDetail)
        Dim estcompatible As Boolean
        ' Passed to RC1 in the activity case and filled by RC3 with the label of a matched
        ' modifier; nothing in this function reads it afterwards.
        Dim activitecorrespondant As String = ""

        Select Case typeChoix

            Case structures_publiques_fse.typeChoixDetails.REMBOURSEMENT_EXCEPTIONNEL
                'fonction de controle de saisie
                'si 3 => longtemps hospitalise
                If CC11(datePrestation, pActe) = 3 Then
                    'liste de choix du remboursement exceptionnel 2 : choix non saisissable
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("(Aucun)", " ", False))
                    'liste de choix saisissable
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("O - Oui", "O", True))
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("N - Non", "N", True))
                Else
                    'liste de choix du remboursement exceptionnel 2 : choix non saisissable
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("(Aucun)", " ", True))
                    'liste de choix saisissable
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("O - Oui", "O", False))
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("N - Non", "N", False))
                End If
            Case structures_publiques_fse.typeChoixDetails.SUPLEMENT_DE_CHARGE
                'liste de choix du supplement de charge
                ListeChoix.Add(New structures_publiques_fse.choixDetail("(Aucun)", "", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("C - Supplément de charges en cabinet", "C", True))

            Case structures_publiques_fse.typeChoixDetails.CODE_ACTIVITE
                ' Fields left in GSV by an earlier request are cleared first, so the buffer for
                ' group 3100 holds only the act code.
                GSV.SupprimerChamps()
                'Ajout des informations pour faire la demande
                GSV.TypeDeGroupe = 3100
                GSV.AjouterChamp(nomActeCcam)
                ' The return values of the first two calls are overwritten unchecked; only the
                ' result of the CCAM-2 query goes to TrapSSVError.
                X = Fisisv32.FISISV_SRT_CommencerZoneEntree()
                X = Fisisv32.FISISV_SRT_CompleterZoneEntree(GSV.Buffer, GSV.Taillebuffer)
                X = Fisisv32.FISISV_SRT_ConsulterDonnee("CCAM-2", dateReference)
                If Fisisv32.TrapSSVError(X, 0, "") Then
                    erreur = True
                    Return ListeChoix
                End If

                'Récupération des structures
                I = 0 ' Première fiche
                ' Records are fetched at indexes 0, 1, 2… until FISISV_RecupStruct returns -4. If
                ' the query itself returned -4, the loop body never runs and the list stays empty.
                ' Each record gives field 1 as the label and field 0 as the activity code, and RC1
                ' sets the selectable flag.
                While X <> -4
                    ' The receive buffer is reset to 1000 spaces before every fetch, matching the
                    ' size passed to the call.
                    Reponsestr = Space(1000)
                    X = Fisisv32.FISISV_RecupStruct(I, Reponsestr, 1000)
                    If X <> -4 Then
                        GSV.Buffer = Reponsestr
                        ListeChoix.Add(New structures_publiques_fse.choixDetail(GSV.Champ(1), GSV.Champ(0), RC1(datePrestation, pActe, GSV.Champ(0), activitecorrespondant)))
                        I += 1
                    End If
                End While

            Case structures_publiques_fse.typeChoixDetails.CODE_PHASE
                GSV.SupprimerChamps()
                'Ajout des informations pour faire la demande
                GSV.TypeDeGroupe = 3101
                GSV.AjouterChamp(nomActeCcam)
                GSV.AjouterChamp(code_activite)
                X = Fisisv32.FISISV_SRT_CommencerZoneEntree()
                X = Fisisv32.FISISV_SRT_CompleterZoneEntree(GSV.Buffer, GSV.Taillebuffer)
                X = Fisisv32.FISISV_SRT_ConsulterDonnee("CCAM-4a", dateReference)
                If Fisisv32.TrapSSVError(X, 0, "") Then
                    erreur = True
                    Return ListeChoix
                End If

                'Récupération des structures
                Reponsestr = Space(1000)
                ' Only the first record is read, and its field 0 is taken as the number of phases.
                ' A value of 3 adds "0 - Phase 0", "1 - Phase 1" and "2 - Phase 2", all
                ' selectable. A value of 0 adds nothing.
                X = Fisisv32.FISISV_RecupStruct(0, Reponsestr, 1000)
                If X <> -4 Then
                    GSV.Buffer = Reponsestr
                    For numPhase = 0 To GSV.Champ(0) - 1
                        ListeChoix.Add(New structures_publiques_fse.choixDetail(CStr(numPhase) & " - Phase " & CStr(numPhase), Trim(CStr(numPhase)), True))
                    Next numPhase
                End If
            ' All four modifier slots read the same TB11-3 list. The slot only decides which of
            ' the other entered modifiers each candidate is checked against.
            Case structures_publiques_fse.typeChoixDetails.MODIFICATEUR1, structures_publiques_fse.typeChoixDetails.MODIFICATEUR2, structures_publiques_fse.typeChoixDetails.MODIFICATEUR3, structures_publiques_fse.typeChoixDetails.MODIFICATEUR4
                'ajout du modificateur à vide
                ListeChoix.Add(New structures_publiques_fse.choixDetail("(Aucun)", "", True))
                X = Fisisv32.FISISV_SRT_CommencerZoneEntree()
                GSV.SupprimerChamps()
                GSV.TypeDeGroupe = 3103
                ' The tariff context values from contextetarifairePS and contextetarifaireBS are
                ' computed for the act date and sent as group 3103.
                GSV.AjouterChamp(contextetarifairePS(CDate(datePrestation)))
                GSV.AjouterChamp(contextetarifaireBS(CDate(datePrestation)))
                X = Fisisv32.FISISV_SRT_CompleterZoneEntree(GSV.Buffer, GSV.Taillebuffer)
                X = Fisisv32.FISISV_SRT_ConsulterDonnee("TB11-3", dateReference)
                If Fisisv32.TrapSSVError(X, -1, "") Then
                    erreur = True
                    Return ListeChoix
                End If
                I = 0 ' Première fiche
                While X <> -4
                    Reponsestr = Space(1000)
                    X = Fisisv32.FISISV_RecupStruct(I, Reponsestr, 1000)
                    If X <> -4 Then
                        GSV.Buffer = Reponsestr
                        ReDim Preserve ModActeUn(I + 1)
                        ModActeUn(I + 1).code = GSV.Champ(0)
                        ModActeUn(I + 1).libelle = GSV.Champ(1)
                        I += 1
                    End If
                End While
                ' Read once and shared by every RC3 check in both passes.
                Dim listemodificateursacompatibilites As List(Of Interface_entree_librairie.tModificateurs) = getModificateursCompatibles(CDate(datePrestation), pActe, pActivite)
                ' The first pass adds only the candidates that pass every check, so all selectable
                ' modifiers come before the refused ones.
                For j = 1 To I
                    estcompatible = True
                    ' A candidate is compared with the modifiers in the other three slots, and
                    ' once one comparison fails the remaining ones are skipped. For example, with
                    ' MODIFICATEUR2 a candidate is checked against mod1, then mod3, then mod4.
                    If typeChoix = structures_publiques_fse.typeChoixDetails.MODIFICATEUR1 Then
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod2, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod3, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod4, CDate(datePrestation))
                    ElseIf typeChoix = structures_publiques_fse.typeChoixDetails.MODIFICATEUR2 Then
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod1, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod3, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod4, CDate(datePrestation))
                    ElseIf typeChoix = structures_publiques_fse.typeChoixDetails.MODIFICATEUR3 Then
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod1, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod2, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod4, CDate(datePrestation))
                    ElseIf typeChoix = structures_publiques_fse.typeChoixDetails.MODIFICATEUR4 Then
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod1, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod2, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod3, CDate(datePrestation))
                    End If
                    ' A candidate missing from the modifiers allowed for this act and activity is
                    ' refused. When RC3 finds it, the candidate's label is also written into
                    ' activitecorrespondant.
                    If estcompatible Then estcompatible = RC3(listemodificateursacompatibilites, ModActeUn(j).code, activitecorrespondant)
                    ' The holiday check on "F" runs even when the candidate is already refused,
                    ' and a failed check forces it to incompatible whatever the earlier checks
                    ' gave.
                    If ModActeUn(j).code = "F" Then
                        'Contrôle jour férié selon le département de la situation CPS
                        If Not ssvfse.controleokferie("", datePrestation, Val(structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13))) Then
                            estcompatible = False
                        End If
                    End If
                    If estcompatible Then
                        ListeChoix.Add(New structures_publiques_fse.choixDetail(ModActeUn(j).code & " - " & ModActeUn(j).libelle, ModActeUn(j).code, estcompatible))
                    End If
                Next j
                ' The second pass repeats the same checks and appends only the refused candidates,
                ' flagged as not selectable. Both passes must keep identical checks, or a modifier
                ' could be listed twice or left out.
                For j = 1 To I
                    estcompatible = True
                    If typeChoix = structures_publiques_fse.typeChoixDetails.MODIFICATEUR1 Then
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod2, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod3, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod4, CDate(datePrestation))
                    ElseIf typeChoix = structures_publiques_fse.typeChoixDetails.MODIFICATEUR2 Then
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod1, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod3, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod4, CDate(datePrestation))
                    ElseIf typeChoix = structures_publiques_fse.typeChoixDetails.MODIFICATEUR3 Then
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod1, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod2, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod4, CDate(datePrestation))
                    ElseIf typeChoix = structures_publiques_fse.typeChoixDetails.MODIFICATEUR4 Then
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod1, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod2, CDate(datePrestation))
                        If estcompatible Then estcompatible = CCAMmod.CCAM_ModificateursCompatibles(ModActeUn(j).code, mod3, CDate(datePrestation))
                    End If
                    If estcompatible Then estcompatible = RC3(listemodificateursacompatibilites, ModActeUn(j).code, activitecorrespondant)
                    If ModActeUn(j).code = "F" Then
                        'Contrôle jour férié selon le département de la situation CPS
                        If Not ssvfse.controleokferie("", datePrestation, Val(structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13))) Then
                            estcompatible = False
                        End If
                    End If
                    If Not (estcompatible) Then
                        ListeChoix.Add(New structures_publiques_fse.choixDetail(ModActeUn(j).code & " - " & ModActeUn(j).libelle, ModActeUn(j).code, estcompatible))
                    End If
                Next j

            ' A fixed list, every entry selectable, with no empty choice.
            Case structures_publiques_fse.typeChoixDetails.JUSTIFICATIF_EXONERATION
                ListeChoix.Add(New structures_publiques_fse.choixDetail("0 - Pas d'exonération", "0", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("3 - Soins particuliers exonérés", "3", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("4 - Soins relatifs aux ALD", "4", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("5 - Assuré ou bénéficiaire exonéré", "5", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("6 - Exonération régimes spéciaux", "6", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("7 - Soins exonérés dans le cadre d'un dispositif de prévention", "7", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("8 - Réservé Régime Général", "8", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("9 - FSV", "9", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("C - Soins exonérés du fait de la nature de l'acte ou du dépassement du seuil", "C", True))

            Case structures_publiques_fse.typeChoixDetails.QUALIFICATIF_DEPENSE
                'liste de choix des dépenses
                ListeChoix.Add(New structures_publiques_fse.choixDetail("(Aucun)", "", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("D - Entente directe", "D", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("E - Exigence particulière", "E", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("F - Déplacement non prescrit", "F", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("G - Acte gratuit", "G", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("N - Acte non remboursable", "N", True))

                ' A, M, B and C are offered only when the current CPS type is Prescripteur. L is
                ' added in every case, after them.
                If Interface_entree_cps.getTypeCpsActuelle() = structures_publiques_cps.typeCps.Prescripteur Then 'Si on est prescripteur
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("A - Dépassement autorisé", "A", True))
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("M - Dépassement maîtrisé", "M", True))
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("B - Dépassement autorisé et entente directe", "B", True))
                    ListeChoix.Add(New structures_publiques_fse.choixDetail("C - Dépassement maîtrisé et exigence particulière", "C", True))
                End If
                ListeChoix.Add(New structures_publiques_fse.choixDetail("L - Prestation soumise à un accord de prise en charge SMG", "L", True))

            Case structures_publiques_fse.typeChoixDetails.CODE_ENTENTE_PREALABLE
                'liste de choix de l'entente préalable
                ListeChoix.Add(New structures_publiques_fse.choixDetail("(Aucun)", "", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("0 - Délai passé sans réponse", "0", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("4 - Réponse favorable obtenue", "4", True))
                ListeChoix.Add(New structures_publiques_fse.choixDetail("5 - Soins d 'urgence manifeste", "5", True))

            Case structures_publiques_fse.typeChoixDetails.CODE_REGROUPEMENT
                ' No input group is sent for TB13-1, so the query depends only on the reference
                ' date.
                X = Fisisv32.FISISV_SRT_CommencerZoneEntree()
                X = Fisisv32.FISISV_SRT_ConsulterDonnee("TB13-1", dateReference)
                If Fisisv32.TrapSSVError(X, -1, "") Then
                    erreur = True
                    Return ListeChoix
                End If
                I = 0 ' Première fiche
                While X <> -4
                    Reponsestr = Space(1000)
                    X = Fisisv32.FISISV_RecupStruct(I, Reponsestr, 1000)
                    If X <> -4 Then
                        ' A fetch that returns 3130 adds no entry but still advances the index, so
                        ' the next record is read after it.
                        If X <> 3130 Then
                            GSV.Buffer = Reponsestr
                            ListeChoix.Add(New structures_publiques_fse.choixDetail(GSV.Champ(0) & " - " & GSV.Champ(1), GSV.Champ(0), True))
                        End If
                        I += 1
                    End If
                End While

            Case structures_publiques_fse.typeChoixDetails.ASSOCIATION_NON_PREVUE
                ' Unlike the other empty choices, this one uses a single space as its code.
                ListeChoix.Add(New structures_publiques_fse.choixDetail("(Aucune)", " ", True))
                X = Fisisv32.FISISV_SRT_CommencerZoneEntree()
                GSV.SupprimerChamps()
                GSV.TypeDeGroupe = 3103
                ' The year, month and day are cut from dateReference by position to build the date
                ' for the tariff context. A value not laid out as yyyyMMdd makes CInt or the
                ' DateTime constructor throw.
                GSV.AjouterChamp(contextetarifairePS(New DateTime(CInt(Left(dateReference, 4)), CInt(Mid(dateReference, 5, 2)), CInt(Mid(dateReference, 7, 2)))))
                GSV.AjouterChamp(contextetarifaireBS(New DateTime(CInt(Left(dateReference, 4)), CInt(Mid(dateReference, 5, 2)), CInt(Mid(dateReference, 7, 2)))))
                X = Fisisv32.FISISV_SRT_CompleterZoneEntree(GSV.Buffer, GSV.Taillebuffer)
                X = Fisisv32.FISISV_SRT_ConsulterDonnee("TB02-2", dateReference)
                If Fisisv32.TrapSSVError(X, -1, "") Then
                    erreur = True
                    Return ListeChoix
                End If
                I = 0 ' Première fiche
                While X <> -4
                    Reponsestr = Space(1000)
                    X = Fisisv32.FISISV_RecupStruct(I, Reponsestr, 1000)
                    If X <> -4 Then
                        GSV.Buffer = Reponsestr
                        ReDim Preserve TableauCodeModActe(I + 1)
                        TableauCodeModActe(I + 1).code = GSV.Champ(0)
                        ' When encoursagrement is set, codes 1–4 get fixed labels instead of the
                        ' table's field 1, and any other code is left without a label.
                        If structures_publiques_librairie.encoursagrement Then
                            Select Case GSV.Champ(0)
                                Case "1"
                                    TableauCodeModActe(I + 1).libelle = "Mêmes voies d'abord"
                                Case "2"
                                    TableauCodeModActe(I + 1).libelle = "Voies d'abord différentes"
                                Case "3"
                                    TableauCodeModActe(I + 1).libelle = "Association de plus de 3 actes"
                                Case "4"
                                    TableauCodeModActe(I + 1).libelle = "Activité d'anesthésie"
                            End Select
                        Else
                            TableauCodeModActe(I + 1).libelle = GSV.Champ(1)

                        End If
                        I += 1
                    End If
                End While
                ' Each association code gets a second query to TB02-1. Group 3122 carries the code
                ' and group 3103 carries the tariff context; both are appended to the same input
                ' zone before the query.
                For k = 1 To I
                    X = Fisisv32.FISISV_SRT_CommencerZoneEntree()
                    GSV.SupprimerChamps()
                    GSV.TypeDeGroupe = 3122
                    GSV.AjouterChamp(TableauCodeModActe(k).code)
                    X = Fisisv32.FISISV_SRT_CompleterZoneEntree(GSV.Buffer, GSV.Taillebuffer)

                    GSV.SupprimerChamps()
                    GSV.TypeDeGroupe = 3103
                    GSV.AjouterChamp(contextetarifairePS(New DateTime(CInt(Left(dateReference, 4)), CInt(Mid(dateReference, 5, 2)), CInt(Mid(dateReference, 7, 2)))))
                    GSV.AjouterChamp(contextetarifaireBS(New DateTime(CInt(Left(dateReference, 4)), CInt(Mid(dateReference, 5, 2)), CInt(Mid(dateReference, 7, 2)))))
                    X = Fisisv32.FISISV_SRT_CompleterZoneEntree(GSV.Buffer, GSV.Taillebuffer)
                    X = Fisisv32.FISISV_SRT_ConsulterDonnee("TB02-1", dateReference)
                    ' An error at this point returns the entries already built for earlier codes,
                    ' with erreur set.
                    If Fisisv32.TrapSSVError(X, -1, "") Then
                        erreur = True
                        Return ListeChoix
                    End If
                    Reponsestr = Space(1000)
                    ' If this fetch returns -4, the code gets no entry. Otherwise field 0 is a
                    ' rate whose last digit is shown after a dot: "500" becomes Left "50",
                    ' formatted "50", then ".0%", giving a label such as "1 - Mêmes voies d'abord
                    ' (50.0%)".
                    X = Fisisv32.FISISV_RecupStruct(0, Reponsestr, 1000)
                    If X <> -4 Then
                        GSV.Buffer = Reponsestr
                        ListeChoix.Add(New structures_publiques_fse.choixDetail(TableauCodeModActe(k).code & " - " & TableauCodeModActe(k).libelle & " (" & VB6.Format(Left(GSV.Champ(0), Len(GSV.Champ(0)) - 1), "0") & "." & Right(GSV.Champ(0), 1) & "%)", TableauCodeModActe(k).code, True))
                    End If
                Next k

            ' Any choice type not handled above sets erreur and returns an empty list.
            Case Else
                erreur = True
                Return ListeChoix

        End Select

        Return ListeChoix

    End Function

    ''' <summary>
    ''' Reads from table CCAM-6 the modifiers allowed for an act and activity on a date, using the
    ''' module-level mdetailCCAM.gsvmotcle, whose fields each call clears and overwrites. Errors
    ''' from opening and filling the input zone go to TrapSSVError but do not stop the function. A
    ''' query error returns an empty list. Records are fetched while the call returns a positive
    ''' value, so any zero or negative return ends the loop, not only -4.
    ''' </summary>
    Public Function getModificateursCompatibles(ByVal DateReference As DateTime, ByVal CodeActe As String, ByVal codeactivite As String) As List(Of Interface_entree_librairie.tModificateurs)
        Dim buffer As New VB6.FixedLengthString(1000)
        Dim retour, I, J As Integer
        Dim i_modif As New List(Of Interface_entree_librairie.tModificateurs)
        retour = Fisisv32.FISISV_SRT_CommencerZoneEntree
        Fisisv32.TrapSSVError(retour, -1, "")
        mdetailCCAM.gsvmotcle.SupprimerChamps()
        mdetailCCAM.gsvmotcle.TypeDeGroupe = 3101
        mdetailCCAM.gsvmotcle.AjouterChamp(CodeActe)
        mdetailCCAM.gsvmotcle.AjouterChamp(codeactivite)
        retour = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
        Fisisv32.TrapSSVError(retour, -1, "")
        ' The date is sent in yyyyMMdd form, the same layout that getListeChoix passes as
        ' dateReference.
        retour = Fisisv32.FISISV_SRT_ConsulterDonnee("CCAM-6", DateReference.ToString("yyyyMMdd"))
        If Fisisv32.TrapSSVError(retour, 0, "") Then Return i_modif
        I = 0
        Do
            buffer.Value = Space(1000)
            ' The loop tests the return value only after the fetch, so at least one fetch is
            ' always attempted at index 0.
            retour = Fisisv32.FISISV_RecupStruct(I, buffer.Value, 1000)
            If retour > 0 Then
                I = I + 1
                mdetailCCAM.gsvmotcle.Buffer = buffer.Value
                ' Fields come in code/label pairs. A record with four fields yields two modifiers,
                ' from fields 0 and 1 and from fields 2 and 3.
                For J = 0 To mdetailCCAM.gsvmotcle.NombreDeChamps - 1 Step 2
                    Dim modif As Interface_entree_librairie.tModificateurs
                    modif.code_modificateur = mdetailCCAM.gsvmotcle.Champ(J)
                    modif.libelle_modificateur = mdetailCCAM.gsvmotcle.Champ(J + 1)
                    i_modif.Add(modif)
                Next
            End If
        Loop Until retour <= 0
        Return i_modif
    End Function

    ''' <summary>
    ''' Scans the list in order and returns True at the first entry whose code equals modificateur,
    ''' writing that entry's label into libelle. With no match, or an empty list, it returns False
    ''' and leaves libelle as it was.
    ''' </summary>
    Public Function RC3(ByRef listeModificateurs As List(Of Interface_entree_librairie.tModificateurs), ByRef modificateur As String, ByRef libelle As String) As Boolean
        For Each mod1 In listeModificateurs
            If mod1.code_modificateur = modificateur Then
                libelle = mod1.libelle_modificateur
                Return True
            End If
        Next
        Return False
    End Function

End Module
