' Builds CCAM control requests for an SSV rule engine through the FISISV functions, then reads the
' engine's result groups back into the shared invoice structure facfse or into output parameters.
' Each request follows the same order: start an input zone, append act-specific groups built in
' the shared gsvmotcle object, apply a named rule, and read the result structures by index only if
' the rule returns an accepted code. TC2TC3_LigneWork and TC1_LigneWork return a reimbursement
' rate and justification code for one detail line. BC1_LigneWork refreshes the unit price of one
' detail line, and BC1 does the same for every CCAM act of the entry grid in a single rule call.
' Once WARNING_BC1 is set, BC1 shows no further message while it stays true.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Public Partial Module mControlesCCAM
    Public tForcages_Renamed() As tForcages

    'Nombre de forçages identifiés par TLSi
    Public nForcages As Integer


    ''' <summary>
    ''' Set to true by BC1 after it shows its price warning; WARNING_BC99 is neither read nor
    ''' written in this module.
    ''' </summary>
    Public WARNING_BC99 As Boolean
    Public WARNING_BC1 As Boolean

    ''' <summary>
    ''' Asks rule C-ExoActe for the reimbursement rate and justification code of detail line
    ''' ligneWork of facfse.wprestCCAM. The outputs are cleared first, so on failure or on a blank
    ''' result the caller gets 0 and an empty string. Returns True only when the rule returns 0.
    ''' </summary>
    Public Function TC2TC3_LigneWork(ByRef codeconvention As String, ByRef ligneWork As Integer, ByRef dateacte As Date, ByRef otauxremb As Short, ByRef ocodejustif As String) As Boolean
        Dim reponse As Integer
        ' Fixed buffer of 10000 characters, passed to FISISV_RecupStruct with the same length, so
        ' each result structure is read into a string of exactly that size.
        Dim buf As New VB6.FixedLengthString(10000)
        otauxremb = 0
        ocodejustif = ""
        reponse = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(reponse)
        ' Each group starts by clearing the shared gsvmotcle fields and setting its group type, so
        ' fields of the previous group are not sent again; the same pattern repeats in every
        ' function here.
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        gsvmotcle.AjouterChamp(VB6.Format(CaisseExecutant, "##0"))
        reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(reponse)
        '# Traitement du forçage TC2
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3440
        gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "###0"))
        ' The date is sent as year, month and day followed by the literal 0000.
        gsvmotcle.AjouterChamp(VB6.Format(dateacte, "yyyymmdd0000"))
        gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM)
        'type coding: attention soit N soit E, ne peut pas être les deux.
        If facfse.ident.actenouveaune Then
            gsvmotcle.AjouterChamp("N")
        ElseIf facfse.ident.acteexoneranthorsfact Then
            gsvmotcle.AjouterChamp("E")
        Else
            gsvmotcle.AjouterChamp("")
        End If
        reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        '# Traitement du forçage TC3 de réponse
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3421
        gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "###0"))
        ' Amounts are sent as whole cents, so a base of 23.45 becomes 2345.
        gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaseremb * 100, "######0"))
        gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaserembhorsforfait * 100, "######0"))
        gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaserembthAMO * 100, "######0"))
        reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        reponse = FISISV_SRT_AppliquerRegle("C-ExoActe")
        TrapSSVError(reponse, 0)
        '---------------------------------------
        If reponse = 0 Then
            'on interprete les forçages délivrés
            reponse = FISISV_RecupStruct(0, buf.Value, 10000)
            ' Loading the raw buffer into gsvmotcle makes TypeDeGroupe and the indexed fields of
            ' the returned structure readable.
            gsvmotcle.Buffer = buf.Value
            Select Case gsvmotcle.TypeDeGroupe
                Case 3431
                    'multiplicité des blocs possible jusqu'à 100
                    '#Le 1er groupette nous concerne à ce stade
                    '#unique
                    If Trim(gsvmotcle(1)) <> "" Then
                        ' With Option Strict Off the text field converts implicitly to Short, and
                        ' non-numeric text raises a conversion error.
                        otauxremb = gsvmotcle(1)
                        ocodejustif = gsvmotcle(2)
                    End If
            End Select
            ' Structure index 1 is read, but its 3441 answer changes no output.
            reponse = FISISV_RecupStruct(1, buf.Value, 10000)
            gsvmotcle.Buffer = buf.Value
            Select Case gsvmotcle.TypeDeGroupe
                Case 3441
                    If gsvmotcle(1) = "O" Then
                        'Do nothing
                    End If
            End Select
            TC2TC3_LigneWork = True
        Else
            TC2TC3_LigneWork = False
        End If

    End Function
    ''' <summary>
    ''' Same exchange as TC2TC3_LigneWork, but for prevention: it uses group 3430 and rule
    ''' C-ExoPrevention and sends no 3400 header. Returns False without calling the engine when
    ''' facfse.ident.actionprevention is false.
    ''' </summary>
    Public Function TC1_LigneWork(ByRef ligneWork As Integer, ByRef dateacte As Date, ByRef otauxremb As Short, ByRef ocodejustif As String) As Boolean
        Dim reponse As Integer
        Dim buf As New VB6.FixedLengthString(10000)
        otauxremb = 0
        ocodejustif = ""
        If Not facfse.ident.actionprevention Then
            TC1_LigneWork = False
            Exit Function
        End If
        reponse = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(reponse)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3430
        gsvmotcle.AjouterChamp("001")
        gsvmotcle.AjouterChamp(VB6.Format(dateacte, "yyyymmdd0000"))
        gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM)
        ' Because of the early exit above, the flag is true here, so O is sent.
        If facfse.ident.actionprevention Then
            gsvmotcle.AjouterChamp("O")
        Else
            gsvmotcle.AjouterChamp("N")
        End If
        reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        ' Besides 0, return codes 53522 and 53525 are also accepted below as usable results.
        reponse = FISISV_SRT_AppliquerRegle("C-ExoPrevention")
        TrapSSVError(reponse, 0)
        'Tolérance signalétique=true et hors signalétique de l'acte avec demande de forçage
        If reponse = 53522 And (Not facfse.ident.actionprevention) Then
            Return False
        ElseIf reponse = 0 Or reponse = 53522 Or reponse = 53525 Then
            'on interprete les forçages délivrés
            reponse = FISISV_RecupStruct(0, buf.Value, 10000)
            gsvmotcle.Buffer = buf.Value
            Select Case gsvmotcle.TypeDeGroupe
                Case 3431
                    'multiplicité des blocs possible jusqu'à 100
                    '#Le 1er groupette nous concerne à ce stade
                    '#unique
                    If Trim(gsvmotcle(1)) <> "" Then
                        otauxremb = gsvmotcle(1)
                        ocodejustif = gsvmotcle(2)
                    End If
            End Select
            reponse = FISISV_RecupStruct(1, buf.Value, 10000)
            gsvmotcle.Buffer = buf.Value
            Select Case gsvmotcle.TypeDeGroupe
                Case 3441
                    If gsvmotcle(1) = "O" Then
                        'Do nothing
                    End If
            End Select
            ' True is returned for any accepted code even when no 3431 group came back, leaving
            ' the outputs at 0 and an empty string.
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Recomputes the unit price of detail line ligneWork with rule C-Pu for date d. When situec is
    ''' not above 0, only the 3400 header is sent and False is returned without applying the rule.
    ''' </summary>
    Public Function BC1_LigneWork(ByRef codeconvention As String, ByRef ligneWork As Integer, ByRef d As Date) As Boolean
        '# Renvoie true si le prix calculé par FSCM est correct
        Dim buf As New VB6.FixedLengthString(10000)
        Dim reponse As Integer

        reponse = FISISV_SRT_CommencerZoneEntree()

        TrapSSVError(reponse)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        gsvmotcle.AjouterChamp(VB6.Format(CaisseExecutant, "##0"))
        reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(reponse)
        If situec > 0 Then

            gsvmotcle.SupprimerChamps()
            gsvmotcle.TypeDeGroupe = 3410
            ' This group always uses 1 as its line reference, whereas BC1 sends the prestation
            ' index; the 3470 group below uses ligneWork.
            gsvmotcle.AjouterChamp("1")
            gsvmotcle.AjouterChamp(VB6.Format(d, "yyyymmdd0000"))
            gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM)
            gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wactiviteCCAM)
            gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wphasetraitementCCAM)
            reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
            TrapSSVError(reponse)
            'traitement des données issues des tarifs secteur ASO de base


            gsvmotcle.SupprimerChamps()
            gsvmotcle.TypeDeGroupe = 3470
            gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "###0"))
            ' Both tariff contexts are computed for the act date d.
            gsvmotcle.AjouterChamp(contextetarifairePS(d))
            gsvmotcle.AjouterChamp(contextetarifaireBS(d))
            reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
            TrapSSVError(reponse)
            reponse = FISISV_SRT_AppliquerRegle("C-Pu")
            TrapSSVError(reponse, 0)

            '---------------------------------------
            If reponse = 0 Then
                'on interprete les forçages délivrés
                reponse = FISISV_RecupStruct(0, buf.Value, 10000)
                gsvmotcle.Buffer = buf.Value
                Select Case gsvmotcle.TypeDeGroupe
                    Case 3411
                        ' When element 3 of wdonneeforcee is true, the existing unit price is kept
                        ' and the returned one is ignored.
                        If Not facfse.wprestCCAM(ligneWork).wdonneeforcee(3) Then
                            ' The returned price is in cents, so a field of 2345 gives 23.45; Val
                            ' yields 0 for non-numeric text.
                            facfse.wprestCCAM(ligneWork).wprixunitaire = Val(gsvmotcle(1)) / 100.0#
                        End If
                    Case 3531
                        'rien à faire de la 
                    Case Else
                        'rien
                End Select
                '-----------------------------------------
                BC1_LigneWork = True
            Else

                BC1_LigneWork = False
            End If
        Else

            'on n'a pas inséré le praticien au complément(3410)
            BC1_LigneWork = False
        End If
    End Function

    ''' <summary>
    ''' Checks and refreshes the unit prices of all CCAM acts in the entry grid saisiefse in one
    ''' C-Pu call. A first pass sets e when any CCAM act code is unknown to the referential on its
    ''' date, and e only suppresses the warning. A second pass appends groups 3410, 3470 and one
    ''' 3530 per forcing code for each act, counting the acts in i. Returns True when no act was
    ''' sent or the rule succeeded, and False otherwise.
    ''' </summary>
    Public Function BC1(ByRef codeconvention As String) As Boolean

        Dim e As Boolean

        Dim reponse As Integer
        Dim buf As New VB6.FixedLengthString(10000)

        Dim j_Renamed, i, k As Integer
        e = False
        ' Rows are scanned until the first one with an empty date; within a row, prestfac lists
        ' facfse.prest indices until the first 0. When benec or situec is not positive, no act is
        ' examined.
        For j_Renamed = 0 To 201
            If saisiefse(j_Renamed).datesaisie = "" Then Exit For
            If (saisiefse(j_Renamed).prestasaisie <> "") And (saisiefse(j_Renamed).datesaisie <> "") Then
                For k = 0 To 201
                    If (benec > 0 And situec > 0) Then
                        If saisiefse(j_Renamed).prestfac(k) = 0 Then Exit For
                        If facfse.prest(saisiefse(j_Renamed).prestfac(k)).prestaCCAM Then
                            ' CDate raises an error if datesaisie holds text that is not a date.
                            If Not CCAMmod.CCAM_ActeExiste(CDate(saisiefse(j_Renamed).datesaisie), facfse.prest(saisiefse(j_Renamed).prestfac(k)).presta_Renamed) Then
                                e = True
                            End If
                        End If
                    End If
                Next
            End If
        Next j_Renamed
        reponse = FISISV_SRT_CommencerZoneEntree
        TrapSSVError(reponse)
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(CaisseExecutant, "##0"))
        reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(reponse)

        i = 0
        For j_Renamed = 0 To 201
            If saisiefse(j_Renamed).datesaisie = "" Then Exit For
            If (saisiefse(j_Renamed).prestasaisie <> "") And (saisiefse(j_Renamed).datesaisie <> "") Then
                For k = 0 To 201
                    If (benec > 0 And situec > 0) Then
                        If saisiefse(j_Renamed).prestfac(k) = 0 Then Exit For
                        If facfse.prest(saisiefse(j_Renamed).prestfac(k)).prestaCCAM Then
                            ' i counts the acts sent and later sets how many result structures are
                            ' read.
                            i = i + 1
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3410
                            ' The prestation index is the line reference, and 3411 results return
                            ' it in field 0 so the price goes back to the matching facfse.prest
                            ' entry.
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(j_Renamed).prestfac(k), "###0"))
                            gsvmotcle.AjouterChamp(VB6.Format(CDate(saisiefse(j_Renamed).datesaisie), "yyyymmdd0000"))
                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(j_Renamed).prestfac(k)).presta_Renamed)
                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(j_Renamed).prestfac(k)).activiteCCAM)
                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(j_Renamed).prestfac(k)).phasetraitementCCAM)
                            reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                            TrapSSVError(reponse)
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3470
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(j_Renamed).prestfac(k), "###0"))
                            gsvmotcle.AjouterChamp(contextetarifairePS(CDate(saisiefse(j_Renamed).datesaisie)))
                            gsvmotcle.AjouterChamp(contextetarifaireBS(CDate(saisiefse(j_Renamed).datesaisie)))
                            reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                            TrapSSVError(reponse)
                            ' Forcing codes are 1-based; with an nbforcageCCAM of 0, no 3530 group
                            ' is sent.
                            For l As Integer = 1 To facfse.prest(saisiefse(j_Renamed).prestfac(k)).nbforcageCCAM
                                gsvmotcle.SupprimerChamps()
                                gsvmotcle.TypeDeGroupe = 3530
                                gsvmotcle.AjouterChamp(VB6.Format(saisiefse(j_Renamed).prestfac(k), "###0"))
                                gsvmotcle.AjouterChamp(facfse.prest(saisiefse(j_Renamed).prestfac(k)).forcageCCAM(l))
                                reponse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                                TrapSSVError(reponse)
                            Next l
                        End If
                    End If
                Next k
            End If
        Next j_Renamed


        ' With no CCAM act sent, the rule is not applied and the function reports success.
        If i > 0 Then

            reponse = FISISV_SRT_AppliquerRegle("C-Pu")
            TrapSSVError(reponse, 0)

            '---------------------------------------
            If reponse = 0 Then
                'on interprete les forçages délivrés
                For j_Renamed = 1 To i
                    ' Results are read from index 0 to i - 1, one per act sent; only 3411 groups
                    ' update a price, and other group types are skipped.
                    reponse = FISISV_RecupStruct(j_Renamed - 1, buf.Value, 10000)
                    gsvmotcle.Buffer = buf.Value
                    Select Case gsvmotcle.TypeDeGroupe
                        Case 3411
                            If Not facfse.prest(Val(gsvmotcle(0))).donneeforcee(3) Then
                                ' Field 1 is divided by 100 through implicit conversion, so 2345
                                ' becomes 23.45.
                                facfse.prest(Val(gsvmotcle(0))).prixunitaire = gsvmotcle(1) / 100.0#
                            End If
                        Case 3531
                            'rien à faire de la
                        Case Else
                            'rien

                    End Select
                Next j_Renamed
                '-----------------------------------------
                BC1 = True
            Else
                'nouveauté 23/06/2010:linformation a déjà été immédiatement donnée lors de linsertion de lacte
                'facturation. Et linformation une fois données ne peut servir à rien à la fin, elle doit etre effacée
                'et se réafficher à chaque fois
                If Not facfse.ident.encoursXml And Not enchargementdetail Then
                    ' The message appears only outside XML processing and detail loading, only
                    ' while WARNING_BC1 is false, and only when the first pass flagged no act as
                    ' unknown.
                    If Not WARNING_BC1 And Not e Then
                        MsgBox("ATTENTION : Le référentiel CCAM n'a pas pu calculer le prix unitaire d'un ou plusieurs actes de la facture." &
                            vbCrLf & "Utilisez l'écran de saisie détaillée (F8) pour corriger la saisie ou accepter les forcages proposés.", MsgBoxStyle.Information, "TransCAM")
                        WARNING_BC1 = True
                    End If
                End If
                BC1 = False
            End If
        Else
            'on n'a pas inséré le praticien au complément(3410)
            BC1 = True
        End If

    End Function

End Module
