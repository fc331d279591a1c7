Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module mControlesCCAM

    '''''------------------------------------------------------------------------
    ''CC1: Cette règle vérifie que la prescription et la prestation (si base prestation) d'association 
    ''     suit bien les règles d'association.
    '''''------------------------------------------------------------------------
    Public Function CC1(ByRef DateReference As Date, ByRef DatePrestas As Date) As Boolean
        Dim LigneBuffer As Compatibility.VB6.FixedLengthString
        Dim gsvprest As GroupeSV
        Dim i, jj, IndiceControle As Integer
        Dim cptprest1, cptprest3, Ierr As Integer
        cptprest1 = 0
        cptprest3 = 0
        ' The 10000-character buffer size must match the length passed to FISISV_RecupStruct.
        LigneBuffer = New Compatibility.VB6.FixedLengthString(10000)
        gsvprest = New GroupeSV
        ' The result stays True unless a mismatch is found.
        CC1 = True
        'Début de la saisie de la zone d'échange
        Ierr = Fisisv32.FISISV_SRT_CommencerZoneEntree()

        For IndiceControle = 1 To structures_publiques_librairie.wmaxLignCCAM
            ' gsvprest is reused for the line group and the forcing groups, so its fields are
            ' cleared before each group is built.
            gsvprest.SupprimerChamps()
            gsvprest.TypeDeGroupe = 3310    'Montant des honoraires SP et Antérieurs
            ' The "###0" index is what comes back in field 0 of the output, so it must match the
            ' wprestCCAM index.
            gsvprest.AjouterChamp(VB6.Format(IndiceControle, "###0"))
            gsvprest.AjouterChamp(VB6.Format(DatePrestas, "yyyymmdd0000"))

            gsvprest.AjouterChamp(facfse.wprestCCAM(IndiceControle).wacteCCAM)

            gsvprest.AjouterChamp(facfse.wprestCCAM(IndiceControle).wactiviteCCAM)
            If Trim(saisiefse(indc).executantligne.numident) = "" Then
                ' With no executant number on the entry, CPS situation fields 8 and 9 are sent
                ' instead.
                gsvprest.AjouterChamp(situcps(structures_publiques_cps.situec).Fields(8))
                gsvprest.AjouterChamp(situcps(structures_publiques_cps.situec).Fields(9))
            Else
                gsvprest.AjouterChamp(Trim(saisiefse(indc).executantligne.numident))
                gsvprest.AjouterChamp(Trim(saisiefse(indc).executantligne.cleident))
            End If
            'Fin de saisie de la zone d'échange
            Ierr = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvprest.Buffer, gsvprest.Taillebuffer)

            ' Each line has 42 control slots. Only the forced ones are sent, as 3530 groups placed
            ' right after that line's 3310 group, so the engine ties each forcing to the line
            ' before it.
            For jj = 1 To 42
                If facfse.wprestCCAM(IndiceControle).tControles_Renamed(jj).Force Then
                    'Apres avoir fixé le code du type de groupe et les données servant de référence
                    'pour le contrôle, ajouter à ce groupe l'ensemble des occurences de forçage s'il y 
                    'en a.
                    gsvprest.SupprimerChamps()
                    gsvprest.TypeDeGroupe = 3530 'Type de groupe regroupant les contrôles de facturation
                    gsvprest.AjouterChamp(VB6.Format(IndiceControle, "###0"))
                    gsvprest.AjouterChamp(facfse.wprestCCAM(IndiceControle).tControles_Renamed(jj).Regle)
                    Ierr = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvprest.Buffer, gsvprest.Taillebuffer)
                End If
            Next jj
        Next IndiceControle
        ' The rule runs once, only after every line and its forcings are in the input zone.
        Ierr = Fisisv32.FISISV_SRT_AppliquerRegle("C-Association")
        If Fisisv32.TrapSSVError(Ierr, 0, "") Then
        End If
        ' Pass or fail depends only on Ierr. The TrapSSVError call above does not change the
        ' result.
        If Ierr = 0 Then
            CC1 = True
            i = 0
            ' Output groups are read by index from 0. The loop ends at 3531 (end of output zone)
            ' or -4.
            Do
                Ierr = Fisisv32.FISISV_RecupStruct(i, LigneBuffer.Value, 10000)
                'Fin de la zone de sortie atteinte
                If Ierr = 3531 Then Exit Do

                If (Ierr <> -4) And (Ierr <> 3531) Then
                    gsvprest.Buffer = LigneBuffer.Value
                    ' Field 0 of each output group is the line index sent in the 3310 group, and
                    ' field 2 is the verdict. With P and D, the association is already set, so any
                    ' entered code is rejected. With N and E, the user must supply a code.
                    Select Case gsvprest(2)
                        Case "P"
                            ' A single space and an empty string both count as no association
                            ' code.
                            If (facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM <> " " And facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM <> "") Then
                                AjouterForcage("", Val(gsvprest(0)), 6, "Association prévue : vous ne devez pas indiquer de code association pour la prestation " & facfse.wprestCCAM(gsvprest(0)).wacteCCAM)

                                ' The loop keeps going after a mismatch, so every faulty line gets
                                ' its own forcing message, not just the first.
                                CC1 = False
                            End If
                            cptprest1 = cptprest1 + 1
                        Case "N"
                            Select Case facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM
                                Case "1", "3"
                                Case Else
                            End Select
                            If facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM <> "3" Then
                                cptprest3 = cptprest3 + 1
                            End If
                            If (facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM = " " Or facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM = "") Then
                                AjouterForcage("", Val(gsvprest(0)), 6, "Association non prévue : vous devez indiquer un code association pour la prestation " & facfse.wprestCCAM(gsvprest(0)).wacteCCAM)

                                CC1 = False
                            End If
                            If gsvprest(1) <> "3" Then
                                cptprest1 = cptprest1 + 1
                            End If
                        Case "E"
                            'Contrôle particulier pour les actes dentaires.
                            If (facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM = " " Or facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM = "") Then
                                AjouterForcage("", Val(gsvprest(0)), 6, "Association non prévue de type dentaire : vous devez indiquer un code association pour la prestation " & facfse.wprestCCAM(gsvprest(0)).wacteCCAM)

                                CC1 = False
                            End If
                        Case "D"
                            'Contrôle particulier pour les actes dentaires.
                            If (facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM <> " " And facfse.wprestCCAM(Val(gsvprest(0))).wassociationCCAM <> "") Then
                                AjouterForcage("", Val(gsvprest(0)), 6, "Association prévue de type dentaire : vous ne devez pas indiquer de code association pour la prestation " & facfse.wprestCCAM(gsvprest(0)).wacteCCAM)
                                CC1 = False
                            End If
                            cptprest1 = cptprest1 + 1
                    End Select
                End If
                i = i + 1
            Loop Until Ierr = -4
        Else
            ' If the engine fails, the function returns False and records no forcing message.
            CC1 = False
        End If
    End Function

    ''''------------------------------------------------------------------------
    ''''RC9: Cette règle vérifie la validité de l'activité par rapport à la date de l'agrément
    ''''     radio pour des actes de radiologie libres.
    ''''------------------------------------------------------------------------
    Public Function RC9(ByRef DateReference As Object, ByRef CodeActe As String, ByRef codeactivite As String, ByRef agrementradio As String) As Boolean
        'Description
        'Cette règle vérifie si le code activité est valide pour la date d'agrément.
        'Cette règle effectue tout d'abord un pré-contrôle en s'assurant que le code 
        'activité dépend par rapport à cette date d'agrément par la table CCAM-40a.
        'Si tel est le cas, il y aura simplement un contrôle d'appartenance à la table
        'C-Radio pour l'occurence de codes Acte / Activité.
        Dim LigneBuffer As Compatibility.VB6.FixedLengthString
        Dim appartcodeactiviteagrement As Integer
        Dim curseur As Boolean
        Dim eltgrae As String
        LigneBuffer = New Compatibility.VB6.FixedLengthString(10000)

        ' The check has two steps: CCAM-40a says whether the activity depends on the accreditation
        ' date, and only then is C-Radio checked.
        appartcodeactiviteagrement = Fisisv32.FISISV_SRT_CommencerZoneEntree()
        If Fisisv32.TrapSSVError(appartcodeactiviteagrement, -1, "") Then
        End If
        mdetailCCAM.gsvmotcle.SupprimerChamps()
        mdetailCCAM.gsvmotcle.TypeDeGroupe = 3101
        mdetailCCAM.gsvmotcle.AjouterChamp(CodeActe)
        mdetailCCAM.gsvmotcle.AjouterChamp(codeactivite)
        appartcodeactiviteagrement = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
        If Fisisv32.TrapSSVError(appartcodeactiviteagrement, -1, "") Then
        End If

        'Consultation de la table CCAM-40a
        appartcodeactiviteagrement = Fisisv32.FISISV_SRT_ConsulterDonnee("CCAM-40a", VB6.Format(DateReference, "yyyymmdd"))
        eltgrae = ""
        ' On an engine error, curseur stays False, so the radiology check is skipped and RC9
        ' returns True.
        If Fisisv32.TrapSSVError(appartcodeactiviteagrement, 0, eltgrae) Then
            ' pas ok : erreur
            curseur = False
        Else
            'OK
            appartcodeactiviteagrement = Fisisv32.FISISV_RecupStruct(0, LigneBuffer.Value, 10000)
            mdetailCCAM.gsvmotcle.Buffer = LigneBuffer.Value
            ' The radiology check is enabled only by a 3116 answer with "O" in field 0. Any other
            ' group type or answer skips it.
            If mdetailCCAM.gsvmotcle.TypeDeGroupe = 3116 Then
                'Si réponse à oui, alors contrôle potentiel portant sur la règle de radiologie.
                If mdetailCCAM.gsvmotcle.Champ(0) = "O" Then
                    curseur = True
                Else
                    curseur = False
                End If
            Else
                'La question posée est-elle reconnue (dans le paramétrage des codes respons 
                'CC (actuellement hors du périmètre d'automate)
                curseur = False
            End If
        End If


        If curseur Then
            'Si le code activité dépend optionnellement d'une date d'agrément, on exécute le contrôle
            'd'appartenance à la table des radios et c'est tout.
            'Pour faciliter la tâche, on définit d'abord le critère à vérifier, c'est à dire 
            'l'appartenance du code activité appartenant à la liste des actes habilités.
            appartcodeactiviteagrement = Fisisv32.FISISV_SRT_CommencerZoneEntree()
            If Fisisv32.TrapSSVError(appartcodeactiviteagrement, -1, "") Then
            End If
            mdetailCCAM.gsvmotcle.SupprimerChamps()
            ' The 3240 group sends accreditation, act and activity, in that order.
            mdetailCCAM.gsvmotcle.TypeDeGroupe = 3240
            mdetailCCAM.gsvmotcle.AjouterChamp(agrementradio)
            mdetailCCAM.gsvmotcle.AjouterChamp(CodeActe)
            mdetailCCAM.gsvmotcle.AjouterChamp(codeactivite)
            appartcodeactiviteagrement = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
            If Fisisv32.TrapSSVError(appartcodeactiviteagrement, -1, "") Then
            End If
            appartcodeactiviteagrement = Fisisv32.FISISV_SRT_ControlerDonnees("C-Radio", VB6.Format(DateReference, "yyyymmdd"))
            If Fisisv32.TrapSSVError(appartcodeactiviteagrement, -1, "") Then
            End If
            ' A return code of 0 means the act/activity pair is in C-Radio for the reference date.
            ' Any other code gives False.
            If appartcodeactiviteagrement = 0 Then
                'Renvoyer vrai
                Return True
            Else
                'Renvoyer faux
                Return False
            End If
        Else
            ' When the activity does not depend on the accreditation date, it is treated as valid.
            Return True
        End If
    End Function

End Module
