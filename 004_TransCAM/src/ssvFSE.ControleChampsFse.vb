' Runs a chain of pre-save checks on the invoice being entered, comparing the Vitale card data,
' the care form's check boxes and combos, and the invoice identification fields, and warns the
' user about each inconsistency with a message box. The function reports through its result
' whether any check was triggered and through its ByRef flag whether the user cancelled. A Cancel
' answer jumps straight to the single exit, skipping the remaining checks. Some checks also change
' state: the justification combo, the AMO third-party box and a module-level answer flag that
' later runs read. Option Compare Text makes every string test case-insensitive.
Option Compare Text

Imports LordeRia.TlsiModeApp
Imports LordeRia.TlsiChecksum
Imports System.Security.Cryptography
Imports TransCAM.ClassMode
Imports TransCAM.mSMG

Partial Module ssvfse

    ''' <summary>
    ''' Both outputs start False; the result turns True as soon as any check fires, even if the user
    ''' then presses OK. Each OkCancel warning lets OK fall through to the next check, so several
    ''' warnings can appear in one call.
    ''' </summary>
    Function debutcontrolechampfse(ByRef annule As Boolean) As Boolean
        Dim Rep As Short
        Dim msg, t As Object
        Dim StrRes As String
        Dim ddref As Date
        Dim dtRes As Date
        '
        annule = False
        debutcontrolechampfse = False
        If VITALE.assure.Fields(VITALE_CODE_REGIME) = "08" Then
            '
            '       Vérifie si SMG
            '
            If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "835" Then
                If VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0300" Then
                    ' Only regime "08" with caisse "835" and centre "0300" reaches this test.
                    ' Because of Or, the warning appears if either the form box or the invoice's
                    ' SMG marker ("O") is missing; nothing here sets them.
                    If Formsoin.CheckSMG.CheckState <> CheckState.Checked Or Strfse.facfse.ident.SMGfse <> "O" Then
                        msg = "Le patient entre dans le cadre des soins médicaux gratuits" & vbCrLf & "Vous ne pouvez le désactiver dans la facture"
                        t = MsgBoxStyle.OkCancel
                        Rep = msgboxe(msg, t)
                        '
                        debutcontrolechampfse = True
                        ' Cancel sets annule and leaves at once; the result is already True.
                        If Rep = MsgBoxResult.Cancel Then annule = True : GoTo sortiecontrole
                    End If
                End If
            End If
        End If
        '
        '
        '
        If Formsoin.CheckSMG.CheckState = CheckState.Checked Then
            ' A ticked complementary third-party box conflicts with free medical care, so the user
            ' is warned.
            If Formsoin.tpcomp.CheckState = CheckState.Checked Then
                debutcontrolechampfse = True
                msg = "Pas de tiers payant complémentaire pour des soins médicaux gratuits"
                t = MsgBoxStyle.OkCancel
                Rep = msgboxe(msg, t)
                If Rep = MsgBoxResult.Cancel Then annule = True : GoTo sortiecontrole
            End If
            '
            '
            '
            If Formsoin.Combonpj.SelectedIndex <> 1 Then Formsoin.Combonpj.SelectedIndex = 1
            ' A zero amount means none was entered and is not compared. For example mttotsmg 20
            ' against montamosmg 25 triggers the warning, while 30 passes.
            If Strfse.facfse.ident.mttotsmg > 0 Then
                If Strfse.facfse.ident.mttotsmg < montamosmg Then
                    debutcontrolechampfse = True
                    msg = "Montant PEC SMG invalide (inférieure à la prise en charge AMO)"
                    t = MsgBoxStyle.OkCancel
                    Rep = msgboxe(msg, t)
                    If Rep = MsgBoxResult.Cancel Then annule = True : GoTo sortiecontrole
                End If
            End If
        End If
        '
        '
        '   Controle  des mode
        '
        If moderemplacement = 1 Then
            ' The third signature option is the desynchronised mode named in the message, refused
            ' when moderemplacement is 1.
            If Formsoin.signature140(2).Checked Then
                debutcontrolechampfse = True
                msg = "Mode désynchronisé impossible en situation de remplacement"
                t = MsgBoxStyle.OkCancel
                Rep = msgboxe(msg, t)
                If Rep = MsgBoxResult.Cancel Then annule = True : GoTo sortiecontrole
            End If
        End If
        '
        '   contrôle Parcours de Soins
        '
        If Not psconcerneparcours Then
            '
            '
            '   désactive le parcours de soins
            '
            If Formsoin.Panelparcours.Visible = True Then
                ' Both branches only warn when the panel's visibility disagrees with
                ' psconcerneparcours; neither changes the panel.
                debutcontrolechampfse = True
                msg = "Votre Spécialité ne doit pas gérer le parcours coordonné de soins" & vbCrLf & _
                "Désactivez son affichage dans TransCAM.ini"
                t = MsgBoxStyle.OkCancel
                Rep = msgboxe(msg, t)
                If Rep = MsgBoxResult.Cancel Then annule = True : GoTo sortiecontrole
            End If
            '
        Else
            '
            '   Activer le parcous
            '
            If Formsoin.Panelparcours.Visible = False Then
                debutcontrolechampfse = True
                msg = "Votre Spécialité doit gérer le parcours coordonné de soins" & vbCrLf & _
                "Activez son affichage dans TransCAM.ini"
                t = MsgBoxStyle.OkCancel
                Rep = msgboxe(msg, t)
                If Rep = MsgBoxResult.Cancel Then annule = True : GoTo sortiecontrole
            End If
        End If
        '
        '
        '
        Rep = mparcoursdesoins.controleparcours()
        ' The result of controleparcours drives the rest: -1 marks a cancellation without any
        ' message here and skips every later check; -2 marks a triggered check; other values leave
        ' the result unchanged.
        If Rep = -1 Then
            '
            '   annule
            '
            debutcontrolechampfse = True
            annule = True
        Else
            If Rep = -2 Then debutcontrolechampfse = True
            ' A present CPS card whose situation field 19 is not "1" can only be used in
            ' desynchronised mode.
            If cpspresente And (situcps(situec).Fields(19) <> "1") And Not Formsoin.signature140(2).Checked Then
                debutcontrolechampfse = True
                msg = "Carte CPS ne permettant pas la signature de facture." & vbCrLf & _
                "Vous ne pouvez enregistrer sauf en mode désynchronisé"
                t = MsgBoxStyle.OkCancel
                Rep = msgboxe(msg, t)
                If Rep = MsgBoxResult.Cancel Then annule = True : GoTo sortiecontrole
            End If
            '
            '
            '       controle validité droits AMO CARTE VITALE
            '
            StrRes = ""
            ' Rights are only checked when AMO third-party payment is ticked and the invoice is
            ' not SMG.
            If Formsoin.tpamo.CheckState = CheckState.Checked And Strfse.facfse.ident.SMGfse <> "O" Then
                '
                '   controle dates de reference AMO et Prestation SANTE
                '
                If declare32.GetPrivateProfileint("options", "cartevirtuelle", 0, tcecini) = 0 Then

                    ' The reference date is worked out from the practitioner type, situation field
                    ' 13, the AMO reference date, the prescription date and the first entry date,
                    ' then tested against the rights periods.
                    dtRes = determinedatelecturevitale(typps, situcps(situec).Fields(13), date_de_reference_AMO, Strfse.facfse.ident.datpres, Strfse.saisiefse(0).datesaisie, StrRes)
                    ddref = dtRes
                    If referencehorsdroitsAMO(ddref, vitpresente, -1) Then
                        ' Once the user has answered Yes (value 1) the question is not asked
                        ' again; 0 and 2 still allow it.
                        If questionTPAMOFINDROITS = 0 Or questionTPAMOFINDROITS = 2 Then
                            If Strfse.facfse.ident.avecAdr Then
                                ' With ADR rights only OK or Cancel is offered, and OK means
                                ' giving up AMO third-party payment; without ADR a Yes/No/Cancel
                                ' question is used instead.
                                Rep = MsgBox("La date de fin des droits retournée par ADR est dépassée ou la date de prescription est antérieure à la date de début des droits retournés par ADR" + vbCrLf + vbCrLf + _
                                        "Vous devez soit abandonner le Tiers Payant sur la part Assurance Maladie Obligatoire, soit changer de support en relisant la carte vitale" + vbCrLf + vbCrLf + _
                                        "Voulez-vous abandonner le tiers payant sur la part Assurance Maladie Obligatoire ?", MsgBoxStyle.OkCancel)

                            Else
                                '
                                If Strfse.facfse.ident.datpres = "" Then
                                    ' An empty prescription date means only the end of rights can
                                    ' be at fault, so a shorter message is shown.
                                    Rep = MsgBox("La date de fin des droits de la Carte Vitale est dépassée, la carte doit être mise à jour" + vbCrLf + vbCrLf + _
                                            "Voulez-vous quand même pratiquer le tiers payant sur la part Assurance Maladie Obligatoire ?", MsgBoxStyle.YesNoCancel)
                                Else
                                    Rep = MsgBox("La date de fin des droits de la Carte Vitale est dépassée" + vbCrLf + _
                                            "ou la date de prescription est antérieure à la date de début des droits de la Carte Vitale" + vbCrLf + _
                                            "la carte doit être mise à jour" + vbCrLf + _
                                            "Voulez-vous quand même pratiquer le tiers payant sur la part Assurance Maladie Obligatoire ?", MsgBoxStyle.YesNoCancel)
                                End If
                            End If
                            If Rep = MsgBoxResult.Cancel Then
                                debutcontrolechampfse = True
                                annule = True
                                GoTo sortiecontrole
                            End If
                            '
                            If Rep = MsgBoxResult.Yes Then
                                ' Yes keeps AMO third-party payment, records a forcing through
                                ' ajouteforcageAMO and stores 1.
                                debutcontrolechampfse = True
                                questionTPAMOFINDROITS = 1
                                'AjouteAMotifFse forcage tpamodroits FSE
                                ajouteforcageAMO("Y")
                            End If
                            '
                            If Rep = MsgBoxResult.No Or (Strfse.facfse.ident.avecAdr And Rep = MsgBoxResult.Ok) Then
                                ' No, or OK in the ADR dialog, unticks AMO third-party payment and
                                ' stores 2.
                                debutcontrolechampfse = True
                                questionTPAMOFINDROITS = 2
                                Formsoin.tpamo.CheckState = CheckState.Unchecked
                            End If
                        End If
                    End If
                End If
            End If
            '
            '
            '   contrôle  des anomalies de la carteVitale
            '
            If vitpresente And VITALE_TYPE_LECTURE = 2 And VITALE.cbenef(benec).nbpercc = 0 And Not Formsoin.signature140(2).Checked Then
                ' A card read with type 2 but no rights period for the current beneficiary is
                ' refused outside desynchronised mode.
                debutcontrolechampfse = True
                msg = "Carte VITALE invalide pour une feuille de soins (aucune période de droits)." & vbLf & vbCr & "Relisez la carte VITALE"
                t = MsgBoxStyle.OkCancel
                Rep = msgboxe(msg, t)
                If Rep = MsgBoxResult.Cancel Then annule = True : GoTo sortiecontrole
            End If
            '
            '   controle PJCV
            '
            If Formsoin.mdfse(2).Checked Then
                ' Index 4 of the justification combo is refused when the third securing mode is
                ' chosen. Cancel here only sets annule because no check follows.
                If Formsoin.Combonpj.SelectedIndex = 4 Then
                    debutcontrolechampfse = True
                    msg = "Pièce justificative Carte VITALE invalide en mode dégradé. Indiquez attestation ou autre ou changez de mode de sécurisation"
                    t = MsgBoxStyle.OkCancel
                    Rep = msgboxe(msg, t)
                    If Rep = MsgBoxResult.Cancel Then annule = True 'Retourne sur l'erreur
                End If
            End If
        End If
        '
        '
        '
sortiecontrole:
        ' Single exit shared by every GoTo; annule has already been set through the ByRef
        ' parameter.
        Return debutcontrolechampfse
    End Function

End Module
