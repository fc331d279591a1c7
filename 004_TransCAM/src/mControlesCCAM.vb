' Prepares input for the FISISV SRT rules engine and copies its answers back onto the current
' invoice, facfse. Every function follows the same order. It starts an input zone, fills gsvmotcle
' one group at a time and pushes each group with FISISV_SRT_CompleterZoneEntree. It then applies a
' named rule and reads numbered output structures back into gsvmotcle through a 10000-character
' buffer. TC2TC3_LigneWork and TC1_LigneWork return a reimbursement rate and a justification code
' for one line, while BC1_LigneWork and BC1 fill unit prices for one line or for the whole entry
' grid.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

Partial Module mControlesCCAM

    Public tForcages_Renamed() As tForcages
    Public nForcages As Integer

    ' indique si l'utilsateur a déjà été warné pour que l'édition ne soit pas stoppée une deuxième fois
    Public WARNING_BC99 As Boolean
    ''' <summary>
    ''' BC1 sets WARNING_BC1 to True after showing its message box, and no function in this module
    ''' clears it.
    ''' </summary>
    Public WARNING_BC1 As Boolean


    ''' <summary>
    ''' Sends the convention, the act and its amounts for one line to the "C-ExoActe" rule, and
    ''' returns through otauxremb and ocodejustif the rate and justification the engine answers.
    ''' </summary>
    Public Function TC2TC3_LigneWork(ByRef codeconvention As String, ByRef ligneWork As Integer, ByRef dateacte As Date, ByRef otauxremb As Short, ByRef ocodejustif As String) As Boolean

        Dim erreur As Integer
        Dim buf As VB6.FixedLengthString = New VB6.FixedLengthString(10000)

        ' The outputs are reset first, so a False return leaves the caller with a rate of 0 and an
        ' empty code.
        otauxremb = 0
        ocodejustif = ""

        erreur = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(erreur)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))
        erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(erreur)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3440
        gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "###0"))
        gsvmotcle.AjouterChamp(VB6.Format(dateacte, "yyyymmdd0000"))
        gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM) ' code CCAM
        ' The flag field holds N when actenouveaune is set, else E when acteexoneranthorsfact is
        ' set, else empty, so N wins when both flags are set.
        If facfse.ident.actenouveaune Then
            gsvmotcle.AjouterChamp("N")
        ElseIf facfse.ident.acteexoneranthorsfact Then
            gsvmotcle.AjouterChamp("E")
        Else
            gsvmotcle.AjouterChamp("")
        End If

        erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(erreur)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3421
        gsvmotcle.AjouterChamp(VB6.Format(ligneWork, "###0"))
        ' Amounts are sent as whole hundredths, so a base of 23.5 becomes 2350.
        gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaseremb * 100, "######0"))
        gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaserembhorsforfait * 100, "######0"))
        gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(ligneWork).wbaserembthAMO * 100, "######0"))
        erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(erreur)

        erreur = FISISV_SRT_AppliquerRegle("C-ExoActe")
        ' Only a result of 0 lets the answer be read; any other result returns False with the
        ' reset outputs.
        TrapSSVError(erreur, 0)
        If erreur = 0 Then

            ' Structure 0 holds the exoneration answer, and a blank rate field keeps the defaults
            ' of 0 and "".
            erreur = FISISV_RecupStruct(0, buf.Value, 10000)
            gsvmotcle.Buffer = buf.Value
            Select Case gsvmotcle.TypeDeGroupe
                Case 3431
                    ' si exonération , enregistrement dans champ TauxRemb et code justification sinon 0 et ""
                    If Trim(gsvmotcle.Champ(1)) <> "" Then
                        ' Champ(1) is converted implicitly from text to Short, so it must hold a
                        ' number.
                        otauxremb = gsvmotcle.Champ(1)
                        ocodejustif = gsvmotcle.Champ(2)
                    End If
                Case Else
            End Select

            erreur = FISISV_RecupStruct(1, buf.Value, 10000)
            gsvmotcle.Buffer = buf.Value
            Select Case gsvmotcle.TypeDeGroupe
                Case 3441
                    'si entrée il existe des donnees forcées
                    If gsvmotcle.Champ(1) = "O" Then
                    End If
                Case Else
            End Select
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Asks the "C-ExoPrevention" rule for a rate and justification code for one prevention act,
    ''' with the same outputs as TC2TC3_LigneWork.
    ''' </summary>
    Public Function TC1_LigneWork(ByRef ligneWork As Integer, ByRef dateacte As Date, ByRef otauxremb As Short, ByRef ocodejustif As String) As Boolean

        Dim erreur As Integer
        Dim buf As VB6.FixedLengthString = New VB6.FixedLengthString(10000)

        otauxremb = 0
        ocodejustif = ""

        ' Without actionprevention nothing is sent to the engine, and the outputs stay at 0 and
        ' "".
        If Not facfse.ident.actionprevention Then
            Return False
        End If

        erreur = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(erreur)

        gsvmotcle.SupprimerChamps()
        ' No 3400 convention group is sent here. The 3430 group carries a fixed line number of
        ' 001, the date, the CCAM code and the prevention flag.
        gsvmotcle.TypeDeGroupe = 3430
        gsvmotcle.AjouterChamp("001")
        gsvmotcle.AjouterChamp(VB6.Format(dateacte, "yyyymmdd0000"))
        gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM) ' code CCAM
        If facfse.ident.actionprevention Then
            gsvmotcle.AjouterChamp("O")
        Else
            gsvmotcle.AjouterChamp("N")
        End If

        erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(erreur)

        erreur = FISISV_SRT_AppliquerRegle("C-ExoPrevention")
        TrapSSVError(erreur, 0)
        If erreur = 53522 And Not facfse.ident.actionprevention Then Return False
        ' Besides 0, the results 53522 and 53525 also let the answer be read and lead to True.
        If erreur = 0 Or erreur = 53522 Or erreur = 53525 Then

            erreur = FISISV_RecupStruct(0, buf.Value, 10000)
            gsvmotcle.Buffer = buf.Value
            Select Case gsvmotcle.TypeDeGroupe
                Case 3431
                    ' si exonération , enregistrement dans champ TauxRemb et code justification sinon 0 et ""
                    If Trim(gsvmotcle.Champ(1)) <> "" Then
                        otauxremb = gsvmotcle.Champ(1)
                        ocodejustif = gsvmotcle.Champ(2)
                    End If
                Case Else
            End Select

            erreur = FISISV_RecupStruct(1, buf.Value, 10000)
            gsvmotcle.Buffer = buf.Value
            Select Case gsvmotcle.TypeDeGroupe
                Case 3441
                    'si entrée il existe des donnees forcées
                    If gsvmotcle.Champ(1) = "O" Then
                    End If
                Case Else
            End Select
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Asks the "C-Pu" rule for the unit price of one CCAM line and stores it in
    ''' facfse.wprestCCAM(ligneWork) unless the price is forced.
    ''' </summary>
    Public Function BC1_LigneWork(ByRef codeconvention As String, ByRef ligneWork As Integer, ByRef d As Date) As Boolean

        Dim erreur As Integer
        Dim buf As VB6.FixedLengthString = New VB6.FixedLengthString(10000)

        erreur = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(erreur)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))
        erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(erreur)

        ' When situec is 0 or less, the zone holds only the convention group and False is returned
        ' without applying the rule.
        If vbcartecps.situec > 0 Then

            gsvmotcle.SupprimerChamps()
            gsvmotcle.TypeDeGroupe = 3410
            gsvmotcle.AjouterChamp("1") ' code prestation
            gsvmotcle.AjouterChamp(VB6.Format(d, "yyyymmdd0000"))
            gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wacteCCAM)
            gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wactiviteCCAM)
            gsvmotcle.AjouterChamp(facfse.wprestCCAM(ligneWork).wphasetraitementCCAM)

            erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
            TrapSSVError(erreur)

            erreur = FISISV_SRT_AppliquerRegle("C-Pu")
            TrapSSVError(erreur, 0)
            If erreur = 0 Then

                erreur = FISISV_RecupStruct(0, buf.Value, 10000)
                gsvmotcle.Buffer = buf.Value
                Select Case gsvmotcle.TypeDeGroupe
                    Case 3411
                        ' on n'affecte pas le prix unitaire si il y a un forcage du prix unitaire
                        If Not facfse.wprestCCAM(ligneWork).wdonneeforcee(3) Then
                            facfse.wprestCCAM(ligneWork).wprixunitaire = Val(gsvmotcle.Champ(1)) / 100
                        End If
                    ' A 3531 answer leaves the price unchanged and still returns True.
                    Case 3531
                        Debug.Print("ATTENTION : BC1_LigneWork non effectué :")
                        ' Commentaire non pris en charge car forfait non spécifique
                    Case Else
                End Select
                Return True
            Else
                Return False
            End If
        Else : Return False
        End If

    End Function
    ''' <summary>
    ''' Sends every CCAM act attached to the entry grid, along with its stored forcings, in one
    ''' "C-Pu" call, then writes each returned unit price onto the matching facfse.prest line.
    ''' </summary>
    Public Function BC1(ByRef codeconvention As String) As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim iforcage As Integer
        Dim mesure1 As Integer
        Dim erreur As Integer
        Dim buf As VB6.FixedLengthString = New VB6.FixedLengthString(10000)

        erreur = FISISV_SRT_CommencerZoneEntree()
        TrapSSVError(erreur)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))
        erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(erreur)

        ' mesure1 counts the 3410 groups sent, and it is also the number of output structures read
        ' back, from index 0 to mesure1 - 1.
        mesure1 = 0 '' nbre d'actes CCAM transmis
        j = 0
        ''' pour chaque ligne de la table de saisie '''
        Do While saisiefse(j).datesaisie <> ""
            If saisiefse(j).prestasaisie <> "" And saisiefse(j).datesaisie <> "" Then
                i = 0
                'pour chaque prestation rattachée à cette ligne '''
                Do While i <= 199
                    ' If either card count is 0, no group is sent, but i still runs through all
                    ' 200 slots.
                    If vbcartevitale.benec > 0 And vbcartecps.situec > 0 Then
                        ' A 0 index ends the list of invoice lines attached to this row.
                        If saisiefse(j).prestfac(i) = 0 Then Exit Do
                        If facfse.prest(saisiefse(j).prestfac(i)).prestaCCAM Then
                            mesure1 = mesure1 + 1
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3410
                            ' The invoice line index is sent as the line number, so that Champ(0)
                            ' of the answer points back into facfse.prest.
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(j).prestfac(i), "###0"))
                            gsvmotcle.AjouterChamp(VB6.Format(CDate(saisiefse(j).datesaisie), "yyyymmdd0000"))
                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(j).prestfac(i)).presta_Renamed)
                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(j).prestfac(i)).activiteCCAM)
                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(j).prestfac(i)).phasetraitementCCAM)

                            erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                            TrapSSVError(erreur)
                            'insertion des forcages
                            For iforcage = 1 To facfse.prest(saisiefse(j).prestfac(i)).nbforcageCCAM
                                gsvmotcle.SupprimerChamps()
                                gsvmotcle.TypeDeGroupe = 3530
                                gsvmotcle.AjouterChamp(VB6.Format(saisiefse(j).prestfac(i), "###0"))
                                gsvmotcle.AjouterChamp(facfse.prest(saisiefse(j).prestfac(i)).forcageCCAM(iforcage))
                                erreur = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                                TrapSSVError(erreur)
                            Next iforcage
                        End If
                    End If
                    i = i + 1
                Loop
            End If
            j = j + 1
        Loop

        If mesure1 > 0 Then

            erreur = FISISV_SRT_AppliquerRegle("C-Pu")
            TrapSSVError(erreur, 0)
            If erreur = 0 Then
                For i = 1 To mesure1
                    j = i - 1
                    ' Answers are read in order, assuming one structure per act sent; for example,
                    ' three acts read structures 0, 1 and 2.
                    erreur = FISISV_RecupStruct(j, buf.Value, 10000)
                    gsvmotcle.Buffer = buf.Value
                    Select Case gsvmotcle.TypeDeGroupe
                        Case 3411
                            ' on n'affecte pas le prix unitaire si il y a un forcage du prix unitaire
                            If Not facfse.prest(Val(gsvmotcle.Champ(0))).donneeforcee(3) Then
                                ' Champ(1) is converted implicitly and divided by 100, so "2350"
                                ' gives 23.5, while donneeforcee(3) keeps a forced price.
                                facfse.prest(Val(gsvmotcle.Champ(0))).prixunitaire = gsvmotcle.Champ(1) / 100
                            End If
                        Case 3531
                            Debug.Print("ATTENTION : BC1 non effectué :")
                            ' Commentaire non pris en charge car forfait non spécifique
                        Case Else
                    End Select
                Next i
                Return True
            Else
                ' The message is skipped during XML processing and detail loading, and WARNING_BC1
                ' limits it to one showing, after which failures only return False.
                If Not encoursxml And Not enchargementdetail Then
                    If Not WARNING_BC1 Then
                        MsgBox("ATTENTION : Le référentiel CCAM n'a pas pu calculer le prix unitaire d'un ou plusieurs actes de la facture." & vbCrLf & _
                               "Utilisez l'écran de saisie détaillée (F8) pour corriger la saisie ou accepter les forcages proposés.", _
                               vbInformation, "TransCAM")
                        WARNING_BC1 = True
                    End If
                End If
                Return False
            End If
        Else
            ' With no CCAM act the rule is not applied, and 1 converts to True, so callers see
            ' success.
            Return 1
        End If

    End Function

End Module
