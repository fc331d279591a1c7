Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.VisualBasic.Compatibility

Partial Module mControlesCCAM


    ''' <summary>
    ''' Checks each billed CCAM procedure against the catalogue, sends them to the "C-Base" rule and
    ''' writes the returned bases and AMO shares back into facfse.prest.
    ''' </summary>
    Function BC99(ByRef codeconvention As String) As Boolean
        'controle des actes effectués : pour tous les actes indiqués, on regarde
        'si dans la CCAM cet acte est un acte associable par l'ensemble des actes facturés
        'en effet, la CCAM est une nomenclature modulaire par nature et permet d'ajouter
        'les majorations et compléments qui se rattachent à un acte

        Dim grcvital As New VB6.FixedLengthString(10000)
        Dim retourGr As Integer
        Dim i As Integer, j As Integer, k As Integer, w As Integer, ncmpGr As Short
        Dim passage As Boolean

        passage = False

        'pour tous les actes facturés, on regarde si il ne faut pas associer d'autres actes
        '-----------------------------------------------------------------------------------------
        'la base de donnée ccam est consultée. on ajoute les mbds dans les bases de rembs
        'à chaque acte, on vérifie que tous les actes qui lui sont associés sont facturés

        'contrôle des actes effectués
        '----------------------------
        i = 0
        ' Entries are read in order up to index 201 and stop at the first one with no date.
        While i <= 201 AndAlso saisiefse(i).datesaisie <> ""

            If saisiefse(i).prestasaisie <> "" And saisiefse(i).datesaisie <> "" Then

                j = 0
                Do While j <= 201
                    ' Without a current beneficiary and situation, nothing is checked, but j still
                    ' runs to 201.
                    If benec > 0 And situec > 0 Then
                        ' A zero in prestfac ends the list of procedures for this entry.
                        If saisiefse(i).prestfac(j) = 0 Then Exit Do

                        If facfse.prest(saisiefse(i).prestfac(j)).prestaCCAM = True Then
                            If Not (CCAMmod.CCAM_ActeExiste(CDate(saisiefse(i).datesaisie), facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed) = True) Then
                                ' A procedure missing from the catalogue at the date of the act
                                ' sets passage. This later suppresses the calculation warning.
                                passage = True
                            End If
                        End If
                    End If
                    j = j + 1
                Loop

            End If

            i = i + 1
        End While

        ' The input zone is started once. Every group added below goes into the same zone until
        ' the rule is applied.
        w = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(w, -1, "")

        'recuperation des actes facturés
        '-------------------------------
        mdetailCCAM.gsvmotcle.SupprimerChamps()
        ' Group 3400 heads the input with the convention code and the executing fund.
        mdetailCCAM.gsvmotcle.TypeDeGroupe = 3400
        mdetailCCAM.gsvmotcle.AjouterChamp(codeconvention) 'code de la convention
        mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))
        w = FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
        Call TrapSSVError(w, -1, "")

        'attention gérer la notion de prix unitaire pour les actes multiples
        'on est obligé de sortir les actes multiples facturés nb de fois
        'sinon potentiellement on met plus d'acte pour rien.
        'il faut sortir sans la quantité.
        'on suppose que le prixunitaire du référentiel est 100% secu mais pas tj le cas

        'attention pour les actes en prévention la terminologie peut ne pas être renseignée
        'car actes non pris en compte
        '----------------------------------------------------------------
        ncmpGr = 0
        For i = 0 To 201 'actes facturés
            If saisiefse(i).datesaisie = "" Then Exit For
            If saisiefse(i).prestasaisie <> "" And saisiefse(i).datesaisie <> "" Then
                For j = 0 To 201   ' boucle de reperage des actes pris en compte avec un coefficient dans la CCAM
                    If benec > 0 And situec > 0 Then
                        If saisiefse(i).prestfac(j) = 0 Then Exit For

                        If facfse.prest(saisiefse(i).prestfac(j)).prestaCCAM = True Then

                            ' ncmpGr decides whether the rule is run and how many result
                            ' structures are read back.
                            ncmpGr = ncmpGr + 1

                            '3420: code presta, date, lieu, terminologie, code ngap
                            mdetailCCAM.gsvmotcle.SupprimerChamps()
                            mdetailCCAM.gsvmotcle.TypeDeGroupe = 3420
                            ' The number of the prestation is its index in facfse.prest. Answers
                            ' are mapped back through Champ(0) using this index.
                            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(i).prestfac(j), "###0"))
                            ' The trailing zeros are output as they stand, so 5 March 2016 gives
                            ' "201603050000".
                            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(CDate(saisiefse(i).datesaisie), "yyyymmdd0000"))
                            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(i).lieuexec, "0")) 'lieu de l'acte
                            mdetailCCAM.gsvmotcle.AjouterChamp("") 'terminologie pour prestation transcodée

                            mdetailCCAM.gsvmotcle.AjouterChamp(facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed)
                            mdetailCCAM.gsvmotcle.AjouterChamp(facfse.prest(saisiefse(i).prestfac(j)).activiteCCAM)
                            mdetailCCAM.gsvmotcle.AjouterChamp(facfse.prest(saisiefse(i).prestfac(j)).phasetraitementCCAM)
                            'modificateurs
                            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(i).prestfac(j)).modCCAM.modAMO(1)))
                            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(i).prestfac(j)).modCCAM.modAMO(2)))
                            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(i).prestfac(j)).modCCAM.modAMO(3)))
                            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(i).prestfac(j)).modCCAM.modAMO(4)))
                            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(i).prestfac(j)).associationCCAM))
                            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(i).prestfac(j)).remboursementexceptionnelCCAM))
                            mdetailCCAM.gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(i).prestfac(j)).supplementchargeCCAM))
                            ' With no executant identifier on the line, fields 8 and 9 of the
                            ' current CPS situation record are sent instead.
                            If Trim(saisiefse(i).executantligne.numident) = "" Then
                                mdetailCCAM.gsvmotcle.AjouterChamp(situcps(situec).Fields(8)) 'numéro de la zone de cps du fichier csv du numéro finess
                                mdetailCCAM.gsvmotcle.AjouterChamp(situcps(situec).Fields(9)) 'numéro de la zone de cps du fichier csv de la clef du finess
                            Else
                                mdetailCCAM.gsvmotcle.AjouterChamp(Trim(saisiefse(i).executantligne.numident)) 'finess de l'executant
                                mdetailCCAM.gsvmotcle.AjouterChamp(Trim(saisiefse(i).executantligne.cleident)) 'siret de l'executant
                            End If
                            w = FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
                            Call TrapSSVError(w, -1, "")


                            'contexte tarifaire
                            'soit la table des prestations ne comporte pas de codes
                            '******************************************************
                            'conventions tarifaires
                            '----------------------
                            mdetailCCAM.gsvmotcle.SupprimerChamps()
                            mdetailCCAM.gsvmotcle.TypeDeGroupe = 3470
                            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(i).prestfac(j), "###0")) 'num de la presta
                            mdetailCCAM.gsvmotcle.AjouterChamp(contextetarifairePS(CDate(saisiefse(i).datesaisie)))
                            mdetailCCAM.gsvmotcle.AjouterChamp(contextetarifaireBS(CDate(saisiefse(i).datesaisie)))
                            w = FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
                            Call TrapSSVError(w, -1, "")

                            'prix unitaire
                            mdetailCCAM.gsvmotcle.SupprimerChamps()
                            mdetailCCAM.gsvmotcle.TypeDeGroupe = 3411
                            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(i).prestfac(j), "###0")) 'num de presta unique
                            ' The unit price is sent in cents, so 28.80 gives "2880".
                            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(i).prestfac(j)).prixunitaire * 100, "######0"))
                            w = FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
                            Call TrapSSVError(w, -1, "")

                            'forçage de la présence des actes (CC,CK,ATM)  (presta alpha x 1012)
                            If facfse.prest(saisiefse(i).prestfac(j)).nbforcageCCAM > 0 Then
                                ' One 3530 group is sent for each forced code. forcageCCAM is read
                                ' from index 1 to nbforcageCCAM.
                                For k = 1 To facfse.prest(saisiefse(i).prestfac(j)).nbforcageCCAM
                                    mdetailCCAM.gsvmotcle.SupprimerChamps()
                                    mdetailCCAM.gsvmotcle.TypeDeGroupe = 3530
                                    mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(i).prestfac(j), "###0")) 'num de presta unique
                                    mdetailCCAM.gsvmotcle.AjouterChamp(facfse.prest(saisiefse(i).prestfac(j)).forcageCCAM(k))
                                    w = FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
                                    Call TrapSSVError(w, -1, "")
                                Next
                            End If

                        End If

                    End If


                Next


            End If

        Next
        'fin boucle sur actes facturés

        If ncmpGr > 0 Then
            'applique la règle
            '-----------------
            retourGr = FISISV_SRT_AppliquerRegle("C-Base")
            Call TrapSSVError(retourGr, 0, "")
            If retourGr = 0 Then

                'analyse du résultat de la C-Base Remb
                '------------------------------------
                For i = 1 To ncmpGr
                    ' Results are fetched by 0-based index, one for each procedure counted in
                    ' ncmpGr.
                    retourGr = FISISV_RecupStruct(i - 1, grcvital.Value, 10000)

                    mdetailCCAM.gsvmotcle.Buffer = grcvital.Value

                    ' Only 3421 and 3531 answers change a line. Other group types are read and
                    ' ignored.
                    Select Case mdetailCCAM.gsvmotcle.TypeDeGroupe
                        Case 3421
                            ' When flag 2 of donneeforcee is set, the base already held is kept
                            ' and copied to baserembthAMO, so the engine's figure does not
                            ' overwrite it.
                            If facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).donneeforcee(2) = False Then
                                ' The engine returns amounts in cents, so "2880" becomes 28.80.
                                facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baseremb = CDbl(mdetailCCAM.gsvmotcle.Champ(1)) / 100
                                facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baserembthAMO = CDbl(mdetailCCAM.gsvmotcle.Champ(3)) / 100
                            Else
                                facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baserembthAMO = facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baseremb
                            End If
                            facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baserembhorsforfait = CDbl(mdetailCCAM.gsvmotcle.Champ(2)) / 100
                            ' Unless qualifdep is "G", an unpaid line defaults its paid amount to
                            ' the base.
                            If facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).montantpaye = 0 And facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).qualifdep <> "G" Then facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).montantpaye = facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baseremb
                            ' Unless qualifdep is "G", the base is capped at the amount paid. For
                            ' example, base 30.00 with 25.00 paid becomes 25.00.
                            If facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baseremb > facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).montantpaye AndAlso facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).qualifdep <> "G" Then facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baseremb = facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).montantpaye
                            'recup du taux de remb
                            'pour calculer la part amo, on est obligé de recalculer en géneral 70%
                            If facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).donneeforcee(4) = False Then
                                ' The AMO share is worked out here from the rounded base, for
                                ' example arrondi1(28.80 * 70 / 100) = 20.16. This is skipped when
                                ' flag 4 of donneeforcee holds a forced amount.
                                facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).rembamo = arrondi1(arrondi1(facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baseremb) * facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).tauxremb / 100)
                            End If
                            ' A rate above 100 could give more than was paid, so the share is
                            ' capped at montantpaye.
                            If facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).tauxremb > 100 And facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).rembamo > facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).montantpaye Then facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).rembamo = facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).montantpaye
                        Case 3531

                            ' A 3531 answer belongs to a forced procedure. Both derived bases take
                            ' the current baseremb.
                            facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baserembhorsforfait = facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baseremb
                            facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baserembthAMO = facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).baseremb
                    End Select

                Next

                BC99 = True
            Else
                'plus souplesse pour le moment car principalement ccam trop détaillé ou pas assez comme les associations à des actes qui existe avec un code association (D,L..) mais non facturés, il ne les calcule pas mais il ne le signale pas bien, donc il n'existe pas de codes retour d'erreur pour le moment
                If (facfse.ident.encoursXml = False And enchargementdetail = False) AndAlso (WARNING_BC99 = False And passage = False) Then
                    MsgBox("ATTENTION : Le référentiel CCAM n'a pas pu calculer la base de remboursement d'un ou plusieurs actes de la facture." + Chr(13) + Chr(10) + "Cette erreur est normale si vous avez associé des actes sans indiquer de code 'Association non prévue'." + Chr(13) + Chr(10) + Chr(13) + Chr(10) + Chr(13) + Chr(10) + "Veuillez corriger les erreurs rencontrées à l'aide de l'écran de saisie détaillée.", MsgBoxStyle.Information, "TransCAM")
                    WARNING_BC99 = True
                End If
                BC99 = False
            End If
        Else
            ' With no CCAM procedure billed there is nothing to calculate.
            BC99 = True
        End If

    End Function

    ''' <summary>
    ''' otaux and ojust are written only when TC1 returns True. Otherwise the caller's values are
    ''' left as they were.
    ''' </summary>
    Public Function TC1(ByRef dateacte As Object, ByRef presta As String, ByRef otaux As Short, ByRef ojust As String) As Boolean
        'contrôle des actes en prévention
        Dim grcvital As New VB6.FixedLengthString(10000)
        Dim SSV_ErrorCode As Integer
        Dim retourGr As Integer

        ' Outside a prevention action the rule is not run at all.
        If facfse.ident.actionprevention = False Then
            TC1 = False
            Exit Function
        End If

        '1 nouvelles mesures en prévention
        'contrôle si acte de prévention
        '------------------------------
        SSV_ErrorCode = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(SSV_ErrorCode, -1, "")

        mdetailCCAM.gsvmotcle.SupprimerChamps()
        mdetailCCAM.gsvmotcle.TypeDeGroupe = 3430
        ' A single procedure is sent, so its number is always 1.
        mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(1, "###0"))
        mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(CDate(dateacte), "yyyymmdd0000"))
        mdetailCCAM.gsvmotcle.AjouterChamp(presta)
        If facfse.ident.actionprevention = True Then
            mdetailCCAM.gsvmotcle.AjouterChamp("O")
        Else
            mdetailCCAM.gsvmotcle.AjouterChamp("N")
        End If
        SSV_ErrorCode = FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
        Call TrapSSVError(SSV_ErrorCode, -1, "")

        retourGr = FISISV_SRT_AppliquerRegle("C-ExoPrevention")
        Call TrapSSVError(retourGr, 0, "")
        TC1 = False
        '--------------------------

        Select Case retourGr
            ' These three return codes are read as a usable answer. Any other code leaves TC1
            ' False.
            Case 0, 53522, 53525

                'extraction des résultats
                '------------------------
                retourGr = FISISV_RecupStruct(0, grcvital.Value, 10000)

                'lecture de la reponse
                '---------------------
                mdetailCCAM.gsvmotcle.Buffer = grcvital.Value
                Select Case mdetailCCAM.gsvmotcle.TypeDeGroupe

                    Case 3431
                        ' An empty rate means the procedure does not qualify, and TC1 stays False.
                        If mdetailCCAM.gsvmotcle.Champ(1) <> "" Then
                            ' CShort raises an overflow error if the rate text is above 32767.
                            otaux = CShort(Val(mdetailCCAM.gsvmotcle.Champ(1))) 'taux
                            ojust = mdetailCCAM.gsvmotcle.Champ(2) 'justification prévention
                            TC1 = True
                        End If


                End Select

        End Select

    End Function


End Module
