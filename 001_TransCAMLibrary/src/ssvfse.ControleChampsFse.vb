' Checks an FSE invoice and asks the user to confirm or cancel each anomaly, and reads two ini
' switches. debutcontrolechampfse checks the whole invoice: SMG, replacement, care pathway, CPS
' card, AMO rights, Vitale reading and degraded mode. It can also change facfse.ident fields
' directly. controlechampsfse calls it first and then checks each act on each entry line. In both,
' a prompt result of 2 means Cancel and stops the checks at once. Everything reads module-level
' state (facfse, VITALE, Strfse, questionTPAMOFINDROITS), so invoice and card data must already be
' loaded.
Imports System.Data.SqlClient
Imports LordeRia

Partial Public Module ssvfse

#Region "Gestion des messages à l'utilisateur pour chaque cas d'erreur / de comportement par rapport à une action/un événement"
    ''' <summary>
    ''' Returns True when at least one case was reported or a field was changed. Sets annule when
    ''' the user picks Cancel (result 2) on any prompt, and no later check runs after that. True
    ''' with annule False means the user accepted every warning.
    ''' </summary>
    Function debutcontrolechampfse(ByRef annule As Boolean) As Boolean
        Dim message As Object, milieu As Object
        Dim messageLecture As String
        Dim ctr As Short

        debutcontrolechampfse = False
        annule = False

        ' Si Patient bénéficiaire ALD Carte B
        If VITALE.assure.Fields(VITALE_CODE_REGIME) = "08" _
           AndAlso VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "835" _
           AndAlso VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0300" Then
            ' Because of Or, the warning appears unless the invoice is both in SMG and flagged
            ' SMGfse = "O". For example, en_SMG True with SMGfse "N" still warns.
            If Not facfse.ident.en_SMG Or facfse.ident.SMGfse <> "O" Then
                message = "Le patient entre dans le cadre des soins médicaux gratuits" & vbCrLf & _
                          "Vous ne pouvez le désactiver dans la facture"
                milieu = vbOKCancel
                ctr = msgboxe(message, milieu)
                debutcontrolechampfse = True
                If ctr = 2 Then
                    annule = True
                    Exit Function
                End If
            End If
        End If

        ' Gestion pour le SMG
        If facfse.ident.en_SMG Then

            If facfse.ident.tpAmc_b Then
                debutcontrolechampfse = True
                ' Here milieu holds the text and message the button style, the reverse of the
                ' other blocks. msgboxe still receives the text first.
                milieu = "Pas de tiers payant complémentaire pour des soins médicaux gratuits"
                message = vbOKCancel
                ctr = msgboxe(milieu, message)
                If ctr = 2 Then
                    annule = True
                    Exit Function
                End If
            End If

            ' In SMG mode the proof code is set to 1 without warning, and the change is reported
            ' through the return value.
            If facfse.ident.code_piece_justificative <> 1 Then
                facfse.ident.code_piece_justificative = 1 'SMG
                debutcontrolechampfse = True
            End If
            ' A zero SMG total skips this check. A positive total below the AMO share in
            ' mSMG.montamosmg, such as 40 against 50, is flagged.
            If facfse.ident.mttotsmg > 0 Then
                If facfse.ident.mttotsmg < mSMG.montamosmg Then
                    debutcontrolechampfse = True
                    message = "Montant PEC SMG invalide (inférieure à la prise en charge AMO)"
                    milieu = vbOKCancel
                    ctr = msgboxe(message, milieu)
                    If ctr = 2 Then
                        annule = True
                        Exit Function
                    End If
                End If
            End If
        End If

        ' Gestion mode désynchronisé impossible en situation de remplacement
        If moderemplacement = 1 Then
            If facfse.ident.mode_desynchro Then
                debutcontrolechampfse = True
                milieu = "Mode désynchronisé impossible en situation de remplacement"
                message = vbOKCancel
                ctr = msgboxe(milieu, message)
                If ctr = 2 Then
                    annule = True
                    Exit Function
                End If
            End If
        End If

        ' Avertir si dans le cadre du parcours de soins et spécialité ne gère pas le parcours coordonné de soins
        If Not psconcerneparcours Then
            ' The care-pathway panel setting must match whether the specialty concerns the
            ' pathway. A mismatch in either direction gets a warning.
            If facfse.ident.panelParcoursVisible Then
                debutcontrolechampfse = True
                message = "Votre Spécialité ne doit pas gérer le parcours coordonné de soins" & vbCrLf & _
                          "Désactivez son affichage dans TransCAM.ini"
                milieu = vbOKCancel
                ctr = msgboxe(message, milieu)
                If ctr = 2 Then
                    annule = True
                    Exit Function
                End If
            End If
        Else
            If Not facfse.ident.panelParcoursVisible Then
                debutcontrolechampfse = True
                milieu = "Votre Spécialité doit gérer le parcours coordonné de soins" & vbCrLf & _
                         "Activez son affichage dans TransCAM.ini"
                message = vbOKCancel
                ctr = msgboxe(milieu, message)
                If ctr = 2 Then
                    annule = True
                    Exit Function
                End If
            End If
        End If

        ' Contrôle parcours coordonné de soins
        ctr = controleparcours()
        ' A controleparcours result of -1 aborts like a Cancel. A result of -2 means something was
        ' reported and accepted. Any other value adds nothing.
        If ctr = -1 Then
            debutcontrolechampfse = True
            annule = True
            Exit Function
        Else
            If ctr = -2 Then
                debutcontrolechampfse = True
            End If
        End If

        ' Ajout validation carte CPS
        If ((cpspresente And situcps(situec).Fields(19) <> "1") And Not facfse.ident.mode_desynchro) Then
            ' Reached when a CPS card is present, field 19 of situcps(situec) is not "1", and the
            ' invoice is not desynchronised. Desynchronised mode is the only way past this block
            ' without a prompt.
            debutcontrolechampfse = True
            message = "Carte CPS ne permettant pas la signature de facture." & vbCrLf & _
                      "Vous ne pouvez enregistrer sauf en mode désynchronisé"
            milieu = vbOKCancel
            ctr = msgboxe(message, milieu)
            If ctr = 2 Then
                annule = True
                Exit Function
            End If
        End If

        ' Contrôle droits AMO sur date carte Vitale
        messageLecture = ""
        Dim dateLecture As Date
        ' AMO rights are checked only when AMO third-party payment is on and the invoice is not
        ' flagged SMGfse = "O". messageLecture is reset to empty before it is passed to
        ' getDateLectureVitale.
        If facfse.ident.tpAmo_b And facfse.ident.SMGfse <> "O" Then
            dateLecture = getDateLectureVitale(messageLecture)
            If vbcartevitale.referencehorsdroitsAMO(dateLecture, vitale_presente, -1) Then
                If facfse.ident.autreSituationDeMigrant Or facfse.ident.avecAdr Then
                    ' questionTPAMOFINDROITS keeps the last answer. A value of 1 (keep third-party
                    ' payment) suppresses the prompt on later runs, while 0 or 2 asks again.
                    If questionTPAMOFINDROITS = 0 Or questionTPAMOFINDROITS = 2 Then
                        If facfse.ident.avecAdr Then
                            ' With ADR the buttons are OK/Cancel, and OK means abandon AMO
                            ' third-party payment. Without ADR they are Yes/No/Cancel, and Yes
                            ' means keep it.
                            ctr = MsgBox("La date de fin des droits retournée par ADR est dépassée ou la date de prescription est antérieure à la date de début des droits retournés par ADR" + vbCrLf + vbCrLf + "Vous devez soit abandonner le Tiers Payant sur la part Assurance Maladie Obligatoire, soit changer de support en relisant la carte vitale" + vbCrLf + vbCrLf + "Voulez-vous abandonner le tiers payant sur la part Assurance Maladie Obligatoire ?", MsgBoxStyle.OkCancel)
                        Else
                            ' An empty prescription date selects the shorter message, which leaves
                            ' out the prescription-date clause.
                            If facfse.ident.datpres = "" Then
                                ctr = MsgBox("La date de fin des droits de la Carte Vitale est dépassée, la carte doit être mise à jour" + vbCrLf + vbCrLf + "Voulez-vous quand même pratiquer le tiers payant sur la part Assurance Maladie Obligatoire ?", MsgBoxStyle.YesNoCancel)
                            Else
                                ctr = MsgBox("La date de fin des droits de la Carte Vitale est dépassée" + vbCrLf + "ou la date de prescription est antérieure à la date de début des droits de la Carte Vitale" + vbCrLf + "la carte doit être mise à jour" + vbCrLf + "Voulez-vous quand même pratiquer le tiers payant sur la part Assurance Maladie Obligatoire ?", MsgBoxStyle.YesNoCancel)
                            End If
                        End If
                        If ctr = 2 Then
                            debutcontrolechampfse = True
                            annule = True
                            Exit Function
                        End If
                        ' Yes (6) keeps third-party payment and records an AMO forcing through
                        ' ajouteforcageAMO. It does not set the return value.
                        If ctr = 6 Then
                            questionTPAMOFINDROITS = 1
                            ajouteforcageAMO("Y")
                        End If
                        ' No (7), or OK (1) in the ADR dialog, switches AMO third-party payment
                        ' off on the invoice itself. Any later run therefore skips this whole
                        ' block.
                        If ctr = 7 Or (facfse.ident.avecAdr And ctr = 1) Then
                            debutcontrolechampfse = True
                            questionTPAMOFINDROITS = 2
                            facfse.ident.tpAmo_b = False
                        End If
                    End If
                End If
            End If
        End If

        ' Contrôle droits AMO carte Vitale et facture feuille de soins
        If vitale_presente And (VITALE_TYPE_LECTURE = 2) And (VITALE.cbenef(benec).nbpercc = 0) And Not (facfse.ident.mode_desynchro) Then
            ' Reached for a Vitale card read with type 2 whose current beneficiary has no rights
            ' period (nbpercc = 0), outside desynchronised mode.
            debutcontrolechampfse = True
            milieu = "Carte VITALE invalide pour une feuille de soins (aucune période de droits)." & vbLf & vbCr & _
                     "Relisez la carte VITALE"
            message = vbOKCancel
            ctr = msgboxe(milieu, message)
            If ctr = 2 Then
                annule = True
                Exit Function
            End If
        End If

        ' Contrôle de la justification du tiers payant AMO en mode dégradé (attestation ou autre piece refusée)
        If facfse.ident.mode_degrade = True Then
            ' Code 4 is rejected in degraded mode unless ADR is used.
            If (facfse.ident.code_piece_justificative = 4 And Not facfse.ident.avecAdr) Then
                debutcontrolechampfse = True
                message = "Pièce justificative Carte VITALE invalide en mode dégradé. Indiquez attestation ou autre ou changez de mode de sécurisation"
                milieu = vbOKCancel
                ctr = msgboxe(message, milieu)
                ' This is the last check, so setting annule is enough and no Exit Function is
                ' needed.
                If ctr = 2 Then
                    annule = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks the invoice before it is formatted: the cases of debutcontrolechampfse, then every act
    ''' of every line against its rules as chargeprestadivqual loads them (beneficiary quality,
    ''' insurance nature, coefficient bounds, age limits). Each finding goes through msgboxe; Cancel
    ''' returns -1 at once. Otherwise the result is 1 when something was reported and 0 when not.
    ''' </summary>
    Function controlechampsfse() As Short
        Dim annule As Boolean
        Dim signale As Boolean
        Dim message As String
        Dim indsai, indprest As Short
        Dim presta As String

        ' A Cancel in the invoice-wide checks stops before any act is examined.
        signale = debutcontrolechampfse(annule)
        If annule Then Return -1

        For indsai = 1 To 201
            For indprest = 0 To 201
                ' A zero index in prestfac marks the end of the acts on this line.
                If Strfse.saisiefse(indsai).prestfac(indprest) = 0 Then Exit For
                presta = facfse.prest(Strfse.saisiefse(indsai).prestfac(indprest)).presta_Renamed
                If presta = "" Then Continue For
                ' Loads the rules for this act before it is tested. The coefficient test also
                ' compares prescont.presta_Renamed with presta before using prescont.
                Call chargeprestadivqual(indsai, indprest)
                message = ""
                ' The tests run in ElseIf order, so only the first failure for an act is reported.
                If controlebenefprest(indsai, indprest) < 0 Then
                    message = "Prestation " & presta & " non autorisée pour ce bénéficiaire"
                ElseIf controlenatureassurance(indsai, indprest) < 0 Then
                    message = "Prestation " & presta & " non remboursable dans cette nature d'assurance"
                ElseIf prescont.presta_Renamed = presta And prescont.coefficient And Not controlecoefficient(presta, facfse.prest(Strfse.saisiefse(indsai).prestfac(indprest)).coefficient) Then
                    ' The coefficient is tested only when prescont matches this act's code and its
                    ' coefficient flag is set.
                    message = "Coefficient " & facfse.prest(Strfse.saisiefse(indsai).prestfac(indprest)).coefficient & " hors des limites de la prestation " & presta
                ElseIf IsDate(Strfse.saisiefse(indsai).datesaisie) AndAlso Not OKlimiteagepresta(presta, CDate(Strfse.saisiefse(indsai).datesaisie), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4), Mid(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 8)) Then
                    message = "Prestation " & presta & " hors des limites d'âge du patient"
                End If
                If message <> "" Then
                    signale = True
                    ' The line number is appended so the user can find the act. Cancel returns -1
                    ' at once, skipping the remaining acts and lines.
                    If msgboxe(message & " (ligne " & indsai & ")", vbOKCancel) = 2 Then Return -1
                End If
            Next indprest
        Next indsai
        ' Returns 1 when anything was reported, including by debutcontrolechampfse, and 0
        ' otherwise.
        Return IIf(signale, 1, 0)
    End Function

#End Region

    ''' <summary>
    ''' True only when both useOct and useFseEnrichie equal 1 in the section and ini file named by
    ''' retrieveConnectionIniInfos. A missing key reads as the default 0, which gives False.
    ''' </summary>
    Function utiliserFseEnrichie() As Boolean
        Dim appliName As String = ""
        Dim fileini As String = ""
        SMTPUtil.retrieveConnectionIniInfos(appliName, fileini)
        If GetPrivateProfileint(appliName, "useOct", 0, fileini) = 1 Then
            If GetPrivateProfileint(appliName, "useFseEnrichie", 0, fileini) = 1 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same ini lookup as utiliserFseEnrichie, but requires octType = 1 instead of useFseEnrichie.
    ''' useOct must still be 1 first.
    ''' </summary>
    Function utiliserFichierUnique() As Boolean
        Dim appliName As String = ""
        Dim fileini As String = ""
        SMTPUtil.retrieveConnectionIniInfos(appliName, fileini)
        If GetPrivateProfileint(appliName, "useOct", 0, fileini) = 1 Then
            If GetPrivateProfileint(appliName, "octType", 0, fileini) = 1 Then
                Return True
            End If
        End If
        Return False
    End Function

End Module
