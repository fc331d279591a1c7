' Validates the working lines of the current invoice in facfse and manages the forcing of control
' errors on its lines. controle_detailNGAP walks every working line, stops at the first invalid
' field with a message and returns -1, or returns 1 when all lines pass. For the control errors,
' InitTableauControlesDansWork fills a line's table of 42 controls with rule codes, labels,
' forcable flags and acte-level flags, and AjouterForcage records each failure in the shared
' nForcages/tForcages_Renamed list. forcageOK then checks that every recorded failure is both
' forcable and forced. Because AjouterForcage and forcageOK read a line's control table,
' InitTableauControlesDansWork must run for that line first.
Imports TransCAM_Library.structures_publiques_librairie
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module mControlesCCAM
    Public tForcages() As tForcages


    'Controle coherence detail prestation / qualif depense / nature prestation / quantité / code justif
    Function controle_detailNGAP(ByVal date_prestation As Date) As Short
        Dim zonectlok As String
        Dim etablissement$, mofor$
        Dim forfait As Double

        ' etablissement and mofor first hold the section and key names for the profile read, then
        ' are reused later for other values.
        zonectlok = ""
        etablissement = "options"
        mofor = "depass"
        ' Overrun threshold read from key "depass" in section "options" of the file named by
        ' tcecini; 9999 is the default passed for when the key is missing.
        forfait = GetPrivateProfileint(etablissement, mofor, 9999, tcecini)

        For ia = 1 To wmaxlign
            ' Each line's detail field must pass controleprestadetCCAM, whatever branch the code
            ' below takes for it.
            If controleprestadetCCAM(facfse.wprest(ia).wdetaildent) = False Then
                MsgBox("Détail prestation invalide")
                controle_detailNGAP = -1
                Exit Function
            End If

            'MODIF 05/06/2019
            zonectlok = Trim(facfse.wprest(ia).wqualifdep)
            ' The trimmed expense qualifier must be empty or one of D, G, F, E, N, A, B, M, C, L;
            ' surrounding spaces are removed first, so " D " is accepted.
            If zonectlok <> "" And zonectlok <> "D" And zonectlok <> "G" _
                And zonectlok <> "F" And zonectlok <> "E" And zonectlok <> "N" _
                And zonectlok <> "A" And zonectlok <> "B" _
            And zonectlok <> "M" And zonectlok <> "C" And zonectlok <> "L" Then
                MsgBox("Qualificatif dépense invalide")
                controle_detailNGAP = -1
                Exit Function
            End If

            ' The exemption justification code is converted to text and trimmed, then must be one
            ' of 0, 3, 4, 5, 6, 7, 9 or the numeric value 999.
            zonectlok = Trim(CStr(facfse.wprest(ia).wcodjustif))

            If zonectlok <> "0" And zonectlok <> "3" And zonectlok <> "4" _
                And zonectlok <> "5" And zonectlok <> "6" And zonectlok <> "7" _
                 And zonectlok <> "9" And CDbl(zonectlok) <> 999 Then

                MsgBox("Code justificatif d'exonération invalide")
                controle_detailNGAP = -1
                Exit Function
            End If

            ' The service complement must be empty or one of N, F, U.
            zonectlok = Trim(facfse.wprest(ia).wcomplementp)
            If zonectlok <> "" And zonectlok <> "N" And zonectlok <> "F" And zonectlok <> "U" Then
                MsgBox("Complément prestation invalide")
                controle_detailNGAP = -1
                Exit Function
            End If

            ' For these five values of Fields(13), a non-empty detail is read as a tooth number:
            ' 11 to 88 or 0 pass, so "12" and "0" are accepted while "95" or "ab" raise the
            ' invalid tooth message.
            If situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "36" Or situcps(situec).Fields(13) = "18" _
            Or situcps(situec).Fields(13) = "01" Or situcps(situec).Fields(13) = "45" Then
                zonectlok = Trim(facfse.wprest(ia).wdetaildent)
                If zonectlok <> "" Then
                    If IsNumeric(zonectlok) Then
                        If Val(zonectlok) >= 11 And Val(zonectlok) <= 88 Then
                        ElseIf Val(zonectlok) = 0 Then
                        Else
                            MsgBox("Numéro dent traitée invalide")
                            controle_detailNGAP = -1
                            Exit Function
                        End If
                    Else
                        MsgBox("Numéro dent traitée invalide")
                        controle_detailNGAP = -1
                        Exit Function
                    End If
                End If
            End If

            ' For value "37", a non-empty detail is checked again through controleprestadetCCAM.
            If situcps(situec).Fields(13) = "37" Then
                zonectlok = Trim(facfse.wprest(ia).wdetaildent)
                If zonectlok <> "" Then
                    If controleprestadetCCAM(zonectlok) = False Then
                        MsgBox("Détail prestation invalide")
                        controle_detailNGAP = -1
                        Exit Function
                    End If
                End If
            End If

            ' wnoprestfac links the working line to its entry in facfse.prest; for value "27", an
            ' LPP-type code other than "PA" needs a 7-character numeric detail, so "1234567"
            ' passes and "123456" fails.
            If situcps(situec).Fields(13) = "27" Then
                If typenomenclature(facfse.prest(facfse.wprest(ia).wnoprestfac).presta_Renamed) = "LPP" And facfse.prest(facfse.wprest(ia).wnoprestfac).presta_Renamed <> "PA" Then
                    zonectlok = Trim(facfse.wprest(ia).wdetaildent)
                    If Len(zonectlok) <> 7 Or Not IsNumeric(zonectlok) Then
                        MsgBox("Code LPP invalide")
                        controle_detailNGAP = -1
                        Exit Function
                    End If
                End If
            End If

            ' The paid amount must be numeric before the comparisons below use it.
            If IsNumeric(facfse.wprest(ia).wmontantpaye) = False Then
                MsgBox("Montant invalide")
                controle_detailNGAP = -1
                Exit Function
            End If

            ' For each NGAP forcing recorded on the linked service, a forcing equal to "5"
            ' requires the paid amount to be at least rembamo; for example 20 paid against 25 is
            ' rejected.
            For i = 1 To facfse.prest(facfse.wprest(ia).wnoprestfac).nbforcageacteNGAP
                If facfse.prest(facfse.wprest(ia).wnoprestfac).forcageacteNGAP(i) = "5" Then
                    If facfse.wprest(ia).wmontantpaye < facfse.prest(facfse.wprest(ia).wnoprestfac).rembamo Then
                        MsgBox("Montant forcé invalide")
                        controle_detailNGAP = -1
                        Exit Function
                    End If
                End If
            Next i

            ' Paid amount minus baseremb is compared with the threshold: paid 50, base 30 and
            ' threshold 15 give 20 > 15, so the user gets the overrun warning; OK continues and
            ' Cancel returns -1.
            If facfse.wprest(ia).wmontantpaye - facfse.prest(facfse.wprest(ia).wnoprestfac).baseremb > forfait Then
                rep = MsgBox("Attention montant en dépassement : " & VB6.Format(facfse.wprest(ia).wmontantpaye, "#########0.00"), MsgBoxStyle.OkCancel)
                If rep = MsgBoxResult.Cancel Then
                    controle_detailNGAP = -1
                    Exit Function
                End If
            End If

            ' mofor is reused to hold the prior-agreement code, which must be 0, 4, 5, empty or a
            ' single space.
            mofor = facfse.wprest(ia).wep
            If mofor <> "0" AndAlso mofor <> "4" AndAlso mofor <> "5" AndAlso mofor <> "" AndAlso mofor <> " " Then
                MsgBox("Code entente préalable invalide")
                controle_detailNGAP = -1
                Exit Function
            End If
            ' Any prior-agreement code other than empty or a single space requires a date in
            ' wdatep that IsDate accepts.
            If facfse.wprest(ia).wep <> " " And facfse.wprest(ia).wep <> "" Then
                If IsDate(facfse.wprest(ia).wdatep) = False Then
                    MsgBox("Entente préalable avec date invalide")
                    controle_detailNGAP = -1
                    Exit Function
                End If
                ' Code "1" with a gap of fewer than 10 days between wdatep and the invoice date
                ' datfse returns -1 whichever button is pressed.
                If facfse.wprest(ia).wep = "1" And DateDiff(DateInterval.Day, CDate(facfse.wprest(ia).wdatep), facfse.ident.datfse) < 10 Then
                    rep = MsgBox("Entente préalable avec date invalide", MsgBoxStyle.OkCancel)
                    controle_detailNGAP = -1
                    Exit Function
                End If
            End If

            ' Only lines whose linked service has a code go through CC6; Fields(13) is formatted
            ' with pattern "00" before it is passed.
            If facfse.prest(facfse.wprest(ia).wnoprestfac).presta_Renamed <> "" Then
                etablissement = VB6.Format(situcps(situec).Fields(13), "00")
                ' The three statements after Then all belong to the single-line If, so a False
                ' from CC6 shows the message, sets -1 and exits.
                If Not CC6(date_prestation, etablissement, facfse.prest(facfse.wprest(ia).wnoprestfac).presta_Renamed) Then MsgBox("Le code prestation '" & facfse.prest(facfse.wprest(ia).wnoprestfac).presta_Renamed & "' doit obligatoirement être codé en CCAM", MsgBoxStyle.Information) : controle_detailNGAP = -1 : Exit Function
            End If
        Next

        ' Reached only when every line passed every check.
        controle_detailNGAP = 1
    End Function

    ''' <summary>
    ''' Returns True at once, without asking, when rule noregle is already among the forcings stored
    ''' for service numeropresta, so the same rule prompts only once per service.
    ''' </summary>
    Function msgboxforcage(ByRef message As String, ByRef noregle As String, ByRef numeropresta As Object) As Boolean
        'concatener ne regle pour indiquer unique
        For i = 1 To facfse.prest(numeropresta).nbforcageCCAM
            If facfse.prest(numeropresta).forcageCCAM(i) = noregle Then
                msgboxforcage = True
                Exit Function
            End If
        Next i
        ' Yes appends the rule to forcageCCAM and returns True; No and Cancel both return False
        ' and store nothing.
        If MsgBox(message & vbCrLf & "Voulez-vous forcer cette erreur ?", MsgBoxStyle.YesNoCancel, "Erreur contrôle ligne facture") = MsgBoxResult.Yes Then
            ' forcageCCAM is used from index 1, with the counter as its upper bound, so ReDim
            ' Preserve grows it by one slot and keeps the earlier rules.
            facfse.prest(numeropresta).nbforcageCCAM = facfse.prest(numeropresta).nbforcageCCAM + 1
            ReDim Preserve facfse.prest(numeropresta).forcageCCAM(facfse.prest(numeropresta).nbforcageCCAM)
            facfse.prest(numeropresta).forcageCCAM(facfse.prest(numeropresta).nbforcageCCAM) = noregle
            msgboxforcage = True
        Else
            msgboxforcage = False
        End If

    End Function


    '--------------------------------------------------
    ' Initialise les controles sur le tableau de travail
    '--------------------------------------------------
    Sub InitTableauControlesDansWork(ByRef ligneWork As Integer, ByRef faireToutReforcer As Boolean)
        ' Short counter for the control indices 0 to 41.
        Dim i As Short

        ' An empty label in slot 0 marks a line whose table was never filled; slot 0 always gets a
        ' non-empty label below, so later calls skip this block and keep the flags already set,
        ' including Force.
        If facfse.wprestCCAM(ligneWork).tControles_Renamed(0).Texte = "" Then

            'Le réglement associé à l'erreur
            facfse.wprestCCAM(ligneWork).tControles_Renamed(0).Regle = "CC8"
            ' Rule CC8 covers both slot 0 and slot 1, and CC7 is used by slots 29 and 39, so a
            ' rule code does not identify a single slot; slots 10, 11, 23 and 28 get no rule or
            ' label here.
            facfse.wprestCCAM(ligneWork).tControles_Renamed(1).Regle = "CC8"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(2).Regle = "RC1"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(3).Regle = "RC2"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(4).Regle = "CC9"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(5).Regle = "CC9B"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(7).Regle = "TC2"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(8).Regle = "TC3"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(6).Regle = "CC1"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(9).Regle = "TC1"

            facfse.wprestCCAM(ligneWork).tControles_Renamed(12).Regle = "RC3"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(13).Regle = "RC4"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(14).Regle = "RC5"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(15).Regle = "RC6"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(16).Regle = "RC7"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(17).Regle = "RC8"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(18).Regle = "RC9"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(19).Regle = "RC11"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(20).Regle = "RC12"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(21).Regle = "RC13"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(22).Regle = "RC14"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(36).Regle = "RC15"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(37).Regle = "RC17"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(24).Regle = "RC16"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(25).Regle = "RC18"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(26).Regle = "CC3"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(27).Regle = "CC5"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(29).Regle = "CC7"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(30).Regle = "CC11"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(31).Regle = "CC12"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(32).Regle = "CC13"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(33).Regle = "CC14"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(34).Regle = "CC15"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(35).Regle = "CC16"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(38).Regle = "X1"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(39).Regle = "CC7"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(40).Regle = "CX3"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(41).Regle = "CX4"

            'Les libellés
            facfse.wprestCCAM(ligneWork).tControles_Renamed(0).Texte = "Cet acte n'existe pas dans le référentiel : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(1).Texte = "Acte non valide à la date des soins : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(2).Texte = "Code activité spécifié incompatible avec l'acte : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(3).Texte = "Acte incompatible avec la phase de traitement spécifiée : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(12).Texte = "Acte incompatible avec le code modificateur"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(13).Texte = "Code modificateur incompatible avec l'age du bénéficiaire : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(14).Texte = "Acte incompatible avec la spécialité de l'exécutant : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(15).Texte = "Frais de déplacement incompatibles avec l'acte CCAM : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(16).Texte = "Acte nécessitant une entente préalable : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(17).Texte = "Compatibilité CCAM / Nature d'assurance"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(18).Texte = "Incompatibilité entre un acte et l'agrément radio de l'éxécutant : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(19).Texte = "Date d'exécution incompatible avec le modificateur Férie : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(20).Texte = "Controle de compatibilité entre deux modificateurs"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(21).Texte = "Acte incompatible avec l'age du bénéficiaire : "
            ' Slots 22, 36, 37, 24 and 6 carry a placeholder label, while slots 27, 31 and 34 get
            ' an empty one; AjouterForcage uses the label only when it receives no message of its
            ' own.
            facfse.wprestCCAM(ligneWork).tControles_Renamed(22).Texte = "Les libellés sont renvoyés par la fonction"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(36).Texte = "Les libellés sont renvoyés par la fonction"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(37).Texte = "Les libellés sont renvoyés par la fonction"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(24).Texte = "Les libellés sont renvoyés par la fonction"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(25).Texte = "Ce code modificateur ne peut pas être indiqué plus d'une fois sur l'ensemble de la facture : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(6).Texte = "Les libellés sont renvoyés par la fonction"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(26).Texte = "Acte complémentaire ne pouvant être facturé seul : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(27).Texte = ""
            facfse.wprestCCAM(ligneWork).tControles_Renamed(29).Texte = "Code regroupement incorrect pour l'acte : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(4).Texte = "Modificateur inconnu : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(30).Texte = "Demande de remboursement exceptiionnel"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(31).Texte = ""
            facfse.wprestCCAM(ligneWork).tControles_Renamed(32).Texte = "Renseignement des modificateurs pour les AMC impossible"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(33).Texte = "Acte avec supplément de charge en cabinet. Vous devez indiquer C dans la colonne SC"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(34).Texte = ""
            facfse.wprestCCAM(ligneWork).tControles_Renamed(35).Texte = "La date de naissance du bénéficiaire est postérieure à la date des soins"
            facfse.wprestCCAM(ligneWork).tControles_Renamed(5).Texte = "Modificateur inconnu : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(9).Texte = "Justificatif d'exonération saisi différent du justificatif d'exonération calculé : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(7).Texte = "Justificatif d'exonération saisi différent du justificatif d'exonération calculé : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(8).Texte = "Justificatif d'exonération saisi différent du justificatif d'exonération calculé : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(38).Texte = "Saisie des numéros de dents traitées invalide"

            facfse.wprestCCAM(ligneWork).tControles_Renamed(39).Texte = "Code regroupement obligatoire pour la prestation : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(40).Texte = "Code justificatif d'exonération obligatoire pour la prestation : "
            facfse.wprestCCAM(ligneWork).tControles_Renamed(41).Texte = "Date d'entente préalable ou date de demande d'entente préalable invalide pour la prestation : "

            'A partir d'ici ce sont les valeurs par défaut
            'Les controles sont par défaut non forcables
            For i = 0 To 41
                facfse.wprestCCAM(ligneWork).tControles_Renamed(i).Forcable = False
            Next

            '... On antériorise le réglement avec "NiveauActe"
            For i = 0 To 41
                facfse.wprestCCAM(ligneWork).tControles_Renamed(i).NiveauActe = True
            Next
            facfse.wprestCCAM(ligneWork).tControles_Renamed(36).NiveauActe = False
            facfse.wprestCCAM(ligneWork).tControles_Renamed(37).NiveauActe = False
            facfse.wprestCCAM(ligneWork).tControles_Renamed(24).NiveauActe = False
            facfse.wprestCCAM(ligneWork).tControles_Renamed(6).NiveauActe = False
            facfse.wprestCCAM(ligneWork).tControles_Renamed(35).NiveauActe = False

            'Les controles forcables
            facfse.wprestCCAM(ligneWork).tControles_Renamed(14).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(9).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(1).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(2).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(3).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(4).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(5).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(7).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(8).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(13).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(17).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(20).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(25).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(12).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(6).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(30).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(29).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(27).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(33).Forcable = True
            facfse.wprestCCAM(ligneWork).tControles_Renamed(22).Forcable = True

        End If

        'sequence de forcage Tout reforcer / forcer 1 par 1
        If faireToutReforcer Then
            For i = 0 To 41
                facfse.wprestCCAM(ligneWork).tControles_Renamed(i).Force = False
            Next
        End If

    End Sub

    '----------------------------------------------------------
    ' Dans le cas de forçage, mémorise le controle à ne pas refaire
    '----------------------------------------------------------
    Sub AjouterForcage(ByRef pDonnee As String, ByRef z As Integer, ByRef nControle As Integer, ByRef pMessage As String)

        ' The list is 1-based: the counter is raised before the resize, so the first failure goes
        ' into slot 1 and slot 0 stays unused.
        nForcages = nForcages + 1
        ReDim Preserve tForcages_Renamed(nForcages)
        ' The entry keeps the working line z and the control slot nControle, which forcageOK later
        ' uses to read that slot's Forcable and Force flags.
        tForcages_Renamed(nForcages).Wligne = z
        tForcages_Renamed(nForcages).controle = nControle
        ' With an empty pMessage the label is the slot's text followed by pDonnee, which is why
        ' the table must be filled first; otherwise pMessage is stored as given.
        If Len(pMessage) = 0 Then
            tForcages_Renamed(nForcages).libelle = facfse.wprestCCAM(z).tControles_Renamed(nControle).Texte & pDonnee
        Else
            tForcages_Renamed(nForcages).libelle = pMessage
        End If

    End Sub

    '----------------------------------------------------------
    ' Renvoie si un acte est OK, c-a-d si toutes les controles forçables or défaillance sont forcés 
    '----------------------------------------------------------
    Function forcageOK() As Boolean

        ' Starts True, so an empty list (nForcages = 0) returns True.
        forcageOK = True
        ' Checks the recorded failures in order and stops at the first one that blocks.
        For i = 1 To nForcages

            ' A failure passes only when its slot is both forcable and forced; a non-forcable slot
            ' or an unforced forcable slot returns False, for example slot 0 always blocks since
            ' it is never made forcable.
            If facfse.wprestCCAM(tForcages_Renamed(i).Wligne).tControles_Renamed(tForcages_Renamed(i).controle).Forcable Then
                If facfse.wprestCCAM(tForcages_Renamed(i).Wligne).tControles_Renamed(tForcages_Renamed(i).controle).Force Then
                Else
                    forcageOK = False
                    Exit For
                End If
            Else
                forcageOK = False
                Exit For
            End If

        Next

    End Function


End Module
