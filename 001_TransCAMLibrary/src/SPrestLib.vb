Friend Module SPrestLib
    ''' <summary>
    ''' This cursor is shared. Every lookup in RechercheActe and RechercheLettreCle moves it with
    ''' FindFirst, so read field values before any nested lookup.
    ''' </summary>
    Public SP_Rs As DAO.Recordset 'Recordset de la table Prestations, utilisé pour la vérification de la saisie
    'Constantes des codes clavier utiles
    '--------------------------------------------
    Public Const SP_MAXAPPELSRECURS As Short = 100
    ''' <summary>
    ''' Navigation keys are Windows key codes and punctuation values are character codes. So 46 is
    ''' shared by SP_KEYDELETE and SP_KEYPOINT, and 39 by SP_KEYRIGHT and SP_KEYGASP, with a
    ''' different meaning depending on which is tested.
    ''' </summary>
    Public Const SP_KEYBACKSPACE As Short = 8
    Public Const SP_KEYTAB As Short = 9
    Public Const SP_KEYLEFT As Short = 37
    Public Const SP_KEYRIGHT As Short = 39
    Public Const SP_KEYSPACE As Short = 32
    Public Const SP_KEYHOME As Short = 36
    Public Const SP_KEYEND As Short = 35
    Public Const SP_KEYDELETE As Short = 46
    Public Const SP_KEYSTAR As Short = 42
    Public Const SP_KEYPLUS As Short = 43
    Public Const SP_KEYSLASH As Short = 47
    Public Const SP_KEY0 As Short = 48
    Public Const SP_KEY9 As Short = 57
    ''' <summary>
    ''' 65 to 90 are the uppercase letters and 97 to 122 the lowercase ones.
    ''' </summary>
    Public Const SP_KEYAm As Short = 65
    Public Const SP_KEYZm As Short = 90
    Public Const SP_KEYA As Short = 97
    Public Const SP_KEYZ As Short = 122
    Public Const SP_KEYPOINT As Short = 46
    Public Const SP_KEYVIRGULE As Short = 44
    Public Const SP_KEYETOILE As Short = 42
    Public Const SP_KEYGASP As Short = 39

    Public Function SP_LostFocus_lib(ByRef SP_Value As String,
                             ByRef pDec() As SP_decSais,
                             ByRef nbrDec As Short,
                             ByRef indicesaisie As Short) As Boolean
        'Fiche Principal Assistant, Controle sur Presta pendant la saisie
        Dim i1 As Short 'indice boucle
        Dim i As Short 'indice tableau intermediaire pour reduire la taille du tableau de retour

        'Verif de la SP_Value saisie
        interface_librairie.verifierSaisie(SP_Value, indicesaisie)
        SP_LostFocus_lib = False
        'calcul de la table simplifiee de resultat a retourner que si la verif determine pas d'erreurs
        i = 0
        'SP_Tdecsais contient le resultat de la verif, pDec attend le retour de presta_lib
        If SP_NdecSais > 0 Then 'calcul de la table simplifiee de resultat a retourner
            ' Slots with pos 0 were cleared by SupprimerDecSais and are skipped. The rest are
            ' packed to the front of pDec.
            For i1 = 0 To SP_NdecSais - 1
                If SP_TdecSais(i1).pos <> 0 Then
                    i = i + 1
                    ' ReDim to i leaves one spare slot at the end, so nbrDec, not the array
                    ' length, is the record count. With no record, pDec is left as passed in.
                    ReDim Preserve pDec(i)
                    pDec(i - 1).pos = SP_TdecSais(i1).pos
                    pDec(i - 1).qte = SP_TdecSais(i1).qte
                    pDec(i - 1).acte_equiv = SP_TdecSais(i1).acte_equiv
                    pDec(i - 1).prix_acte = SP_TdecSais(i1).prix_acte
                    pDec(i - 1).complement_prest = SP_TdecSais(i1).complement_prest
                    pDec(i - 1).qualif_depense = SP_TdecSais(i1).qualif_depense
                    pDec(i - 1).acte = SP_TdecSais(i1).acte
                    pDec(i - 1).coef = SP_TdecSais(i1).coef
                End If
            Next
        End If
        nbrDec = i
        ' Errors are judged from SP_NbrErr alone, and the records are returned even when it is
        ' non-zero.
        If SP_NbrErr > 0 Then SP_LostFocus_lib = True

    End Function

    Public Function SP_RecupererPrixActe(ByRef acte As String) As Double
        Dim i As Short
        Dim su_pt As Double

        su_pt = 0
        ' If SP_PrixPresta was never dimensioned, UBound raises an error and the jump returns 0.
        On Error GoTo L0

        ' Index 0 is not used, so an array with upper bound 0 holds no price.
        If UBound(SP_PrixPresta) > 0 Then
            For i = 1 To UBound(SP_PrixPresta)
                If UCase(acte) = UCase(SP_PrixPresta(i).presta_Renamed) Then
                    su_pt = SP_PrixPresta(i).prix
                    ' The matched entry is emptied, so each price is handed out once. A second
                    ' call for the same act returns the next matching entry, or 0.
                    SP_PrixPresta(i).presta_Renamed = ""
                    SP_PrixPresta(i).prix = 0
                    Exit For
                End If
            Next i
        End If
L0:
        SP_RecupererPrixActe = su_pt
    End Function

    Public Sub VerifSaisiePresta(ByVal posDeb As Short,
                                 ByVal posFin As Short,
                                 ByVal SubposDeb As Short,
                                 ByVal SubposFin As Short,
                                 ByVal pActes As String,
                                 ByVal iQteMultiplicative As Integer,
                                 ByVal iNbreAppelsRecurs As Short,
                                 ByVal indicesaisiepresta As Short)


        Dim i As Short
        Dim SubposDebCourant As Short

        'Gestion du nombre max d'appels récursifs
        iNbreAppelsRecurs = iNbreAppelsRecurs + 1
        ' iNbreAppelsRecurs is passed by value down the chain, so it counts the nesting depth of
        ' alias expansions, not the total number of calls. An alias that expands to itself stops
        ' here after 100 levels, with the whole posDeb to posFin range marked.
        If iNbreAppelsRecurs > SP_MAXAPPELSRECURS Then
            MsgBox("ERREUR : Nombre maximum d'appels récursifs atteint dans la fonction VerifSaisiePresta")
            Call PositionnerErreurs(posDeb, posFin)
            Exit Sub
        End If

        ' A leading + is skipped. Example: in C+V with SubposDeb 1 and SubposFin 3, DecompPresta
        ' gets C at 1 and V at 3.
        If Mid(pActes, SubposDeb, 1) = "+" Then
            SubposDebCourant = SubposDeb + 1
        Else
            SubposDebCourant = SubposDeb
        End If

        If SubposDebCourant > SubposFin Then Exit Sub 'Cas où un + apparait en fin de chaine saisie
        For i = SubposDebCourant To SubposFin
            ' A + at SubposFin takes this branch, so no empty segment is passed after it.
            If Mid(pActes, i, 1) = "+" Then
                Call DecompPresta(posDeb, posFin, SubposDebCourant, i - 1, Mid(pActes, SubposDebCourant, i - SubposDebCourant), iQteMultiplicative, iNbreAppelsRecurs, indicesaisiepresta)
                SubposDebCourant = i + 1
            ElseIf i = SubposFin Then
                Call DecompPresta(posDeb, posFin, SubposDebCourant, i, Mid(pActes, SubposDebCourant, i - SubposDebCourant + 1), iQteMultiplicative, iNbreAppelsRecurs, indicesaisiepresta)
                SubposDebCourant = i + 1
            End If
        Next i
    End Sub


    'Fonction chargee de trouver et de renvoyer l'integralite des parametres d'un acte ou d'une sequence d'actes
    'a partir de la position de la chaine acte jusqu'a SubposFin
    Public Sub DecompPresta(ByVal posDeb As Short,
                            ByVal posFin As Short,
                            ByVal SubposDeb As Short,
                            ByVal SubposFin As Short,
                            ByVal pActes As String,
                            ByVal iQteMultiplicative As Integer,
                            ByVal iNbreAppelsRecurs As Short,
                            ByVal indicesaisie As Short)

        Dim iQte As Integer, i As Short, deb_qte As Short = 0, fin_qte As Short = 0, deb_acte As Short = 0, deb_coef As Short = 0, fin_coef As Short
        Dim sActeSaisi As String = "", sCoefSaisi As String = "", sActeEquivR As String = "", dPrixActeR As Double
        Dim sComplementPrest As String = "", sQualifDepense As String = ""
        ' These flags are Short, not Boolean: True stores -1 and Not -1 is 0. Only ever set them
        ' to True, because Not on any other non-zero value is still non-zero.
        Dim bStar, bActe, bFinCoef, bSlash, bPoint As Short, deb_coefEntier As Short
        Dim iCar As Short
        Dim sErrCoef As String

        ' An empty segment, such as the text between two consecutive + signs, produces neither a
        ' record nor an error.
        If SubposDeb = 0 Or Len(pActes) = 0 Then Exit Sub

        'Lors de cette boucle on compose les informations utiles pour l'existence de l'acte
        'Si on est sur de l'existence, toutes les infos partielles sont analysees apres la boucle pour assurer le renvoi
        i = 1
        ' Characters are read left to right through the fields in turn: quantity, act,
        ' coefficient, then invalid coefficient text. i must advance on each pass, except where a
        ' digit is handed over to the coefficient field.
        Do
            iCar = Asc(Mid(pActes, i, 1))
            If Not bStar Then
                'Champ quantite
                If saisiedetaillee Then 'Cas du fonctionnement en mode SP_Premium
                    ' In this mode a quantity exists only when a * follows it. Leading digits
                    ' without a * are taken as the start of the act, and deb_qte is reset at the
                    ' first other character.
                    Select Case iCar
                        Case 42 'On trouve l'etoile (ie un *) --> fin de la qte
                            deb_acte = i
                            deb_qte = 1
                            fin_qte = i
                            ' Val stops at the first non-digit, so 12* gives 12.
                            iQte = Val(Mid(pActes, deb_qte, i - deb_qte + 1))
                            bStar = True
                            i = i + 1
                            deb_acte = i
                        Case 48 To 57 'On a trouve un chiffre
                            iQte = 0
                            deb_qte = i
                            deb_acte = 1
                            sActeSaisi = Mid(pActes, deb_acte, i - deb_acte + 1)
                            i = i + 1
                        Case Else
                            bStar = True
                            deb_qte = 0
                            fin_qte = 0
                            iQte = 0
                            deb_acte = 1
                            sActeSaisi = Mid(pActes, deb_acte, i - deb_acte + 1)
                            i = i + 1
                    End Select
                Else 'Cas du fonctionnement de SP_Nov
                    Select Case iCar
                        Case 48 To 57 'On a trouve un chiffre
                            If deb_qte = 0 Then deb_qte = i
                            fin_qte = i
                            Try
                                ' Val returns a Double. Values of 1,000,000 and above are set to 0
                                ' so the Integer conversion cannot overflow, and the default below
                                ' then turns that 0 into 1. Example: 1234567*C is stored with
                                ' quantity 1.
                                If Val(Mid(pActes, deb_qte, i - deb_qte + 1)) < 1000000 Then
                                    iQte = Val(Mid(pActes, deb_qte, i - deb_qte + 1))
                                Else
                                    iQte = 0
                                End If
                            Catch ex As Exception
                                iQte = 0
                            End Try
                            i = i + 1
                        Case 42 'On trouve l'etoile (ie un *) --> fin de la qte
                            bStar = True
                            i = i + 1
                        Case Else 'Debut de l'acte sans quantite saisie
                            ' Without a *, the first non-digit ends the quantity and starts the
                            ' act: 2C gives quantity 2 and act C.
                            If deb_acte = 0 Then deb_acte = i
                            sActeSaisi = Mid(pActes, deb_acte, i - deb_acte + 1)
                            i = i + 1
                            bStar = True
                    End Select
                End If
            ElseIf Not bActe Then
                'Champ acte
                Select Case iCar
                    Case 42 'Fin de l'acte
                        i = i + 1
                        bActe = True
                    Case 48 To 57 'On a trouve un chiffre
                        ' In this mode digits always belong to the act, and only a * ends it.
                        If saisiedetaillee Then
                            If deb_acte = 0 Then deb_acte = i
                            sActeSaisi = Mid(pActes, deb_acte, i - deb_acte + 1)
                            i = i + 1
                        ElseIf Len(sActeSaisi) > 0 Then
                            'Si la lettre cle est reconnue, le chiffre commence le coefficient
                            If RechercheLettreCle(sActeSaisi) <> 0 Then
                                ' i is not advanced here, so the same digit is read again by the
                                ' coefficient branch as its first character. Example: with C
                                ' accepted as a key letter, C2 gives act C and coefficient 2.
                                bActe = True
                            Else
                                If deb_acte = 0 Then deb_acte = i
                                sActeSaisi = Mid(pActes, deb_acte, i - deb_acte + 1)
                                i = i + 1
                            End If
                        Else
                            If deb_acte = 0 Then deb_acte = i
                            sActeSaisi = Mid(pActes, deb_acte, i - deb_acte + 1)
                            i = i + 1
                        End If
                    Case Else
                        If deb_acte = 0 Then deb_acte = i
                        sActeSaisi = Mid(pActes, deb_acte, i - deb_acte + 1)
                        i = i + 1
                End Select
            ElseIf Not bFinCoef Then
                'Champ coef
                Select Case iCar
                    ' The coefficient accepts digits, one / and one point. A second / or point
                    ' starts the error range at deb_coef. Any other character ends the coefficient
                    ' and marks the rest of the segment.
                    Case 48 To 57 'On a trouve un chiffre
                        If deb_coefEntier = 0 Then deb_coefEntier = i
                        fin_coef = i
                        sCoefSaisi = Mid(pActes, deb_coefEntier, i - deb_coefEntier + 1)
                        i = i + 1
                    Case 47 'On a trouve un slash
                        If Not bSlash Then
                            If deb_coefEntier = 0 Then deb_coefEntier = i
                            fin_coef = i
                            sCoefSaisi = Mid(pActes, deb_coefEntier, i - deb_coefEntier + 1)
                            i = i + 1
                            bSlash = True
                        Else
                            If deb_coef = 0 Then deb_coef = i
                            sErrCoef = Mid(pActes, deb_coef, i - deb_coef + 1)
                            i = i + 1
                        End If
                    Case 46 'On trouve un point
                        If Not bPoint Then
                            If deb_coefEntier = 0 Then deb_coefEntier = i
                            fin_coef = i
                            sCoefSaisi = Mid(pActes, deb_coefEntier, i - deb_coefEntier + 1)
                            i = i + 1
                            bPoint = True
                        Else
                            If deb_coef = 0 Then deb_coef = i
                            sErrCoef = Mid(pActes, deb_coef, i - deb_coef + 1)
                            i = i + 1
                        End If
                    Case Else 'Caractere non valide dans le coef
                        bFinCoef = True
                        deb_coef = i
                        sErrCoef = Mid(pActes, deb_coef, i - deb_coef + 1)
                        i = i + 1
                End Select
            Else
                'Suite d'une saisie erronee du coef
                sErrCoef = Mid(pActes, deb_coef, i - deb_coef + 1)
                i = i + 1
            End If
            'Valeurs par defaut de la quantite et du coefficient
            If iQte = 0 Then iQte = 1
            ' These defaults apply on every pass, so a typed quantity of 0 becomes 1, and an act
            ' without a coefficient gets coefficient 1.
            If sCoefSaisi = "" Then sCoefSaisi = "1"
        Loop Until i > Len(pActes)

        'Remarque : ces controles sont effectues dans le bon ordre (de gauche à droite dans la chaine a decomposer)
        '           pour assurer la coherence des messages d'erreurs et des soulignements :

        iQte = iQte * iQteMultiplicative

        'Nature : Acte
        '---------------
        If deb_acte <> 0 Then
            'Appel à la fonction de recherche des propriétés d'un acte
            Select Case RechercheActe(posDeb,
                                      posFin,
                                      sActeSaisi,
                                      iQte,
                                      iNbreAppelsRecurs,
                                      sActeEquivR,
                                      dPrixActeR,
                                      sComplementPrest,
                                      sQualifDepense,
                                      indicesaisie)
                ' Code 3 (alias) matches no Case and falls through to the alias handling below.
                Case 2 'Acte existe, coefficient autorise
                    GoTo L0
                Case 0 'Acte n'existe pas
                    ' The whole segment is marked. Clearing the act keeps it out of SP_TdecSais
                    ' and also lets the quantity check below mark a typed quantity.
                    Call PositionnerErreurs(SubposDeb, SubposFin)
                    sActeSaisi = ""
                    GoTo L0
                Case 1 'Acte existe, coefficient non autorise
                    If deb_coefEntier <> 0 Then
                        ' Segment offsets become positions as SubposDeb + offset - 1. A segment
                        ' starting at 5, with its coefficient at offsets 2 to 3, marks 6 to 7.
                        Call PositionnerErreurs(SubposDeb + deb_coefEntier - 1, SubposDeb + fin_coef - 1)
                    End If
                    GoTo L0
            End Select

            'Cas de l'alias : l'acte a deja ete decompose par l'appel recursif
            If deb_coefEntier <> 0 Then
                ' The alias itself takes no coefficient. Clearing the act, the quantity and
                ' deb_qte keeps it from being stored and from raising a quantity error.
                Call PositionnerErreurs(SubposDeb + deb_coefEntier - 1, SubposDeb + fin_coef - 1)
            End If
            'Un rappel des variables : - deb_qte contient le début du champ qté si saisi, zero sinon
            '                          - fin_qte contient la position à la fin du champ qté si saisi, zero sinon
            sActeSaisi = ""
            iQte = 0
            deb_qte = 0
        End If

L0:
        'Nature : Coef
        '--------------
        'Erreur(4) : Erreur dans la saisie du coefficient
        If deb_coef <> 0 Then
            ' The coefficient error runs to posFin, the end of the whole range, not to SubposFin.
            Call PositionnerErreurs(SubposDeb + deb_coef - 1, posFin)
        End If

        'Erreur(5) : Erreur dans la saisie de la quantite
        If deb_qte <> 0 And (sActeSaisi = "" Or IsDBNull(sActeSaisi)) Then
            ' Reached when digits were typed but no valid act follows, such as 12 or 12* alone, or
            ' after an unknown act.
            Call PositionnerErreurs(SubposDeb + deb_qte - 1, SubposDeb + fin_qte - 1)
        End If

        'Stockage du résultat de la Decomposition, insertion de l'enregistrement à la position posDeb
        'Controle de validité du résultat : qte, acte saisi et coef existent
        '-----------------------------------------------------------------------------------------------------
        If iQte <> 0 And sActeSaisi <> "" And Not IsDBNull(sActeSaisi) And sCoefSaisi <> "" And Not IsDBNull(sCoefSaisi) Then
            ' Every record of one input, including all + segments and alias expansions, is stored
            ' with the same pos, posDeb. pos 0 marks a cleared slot, so posDeb must be non-zero or
            ' SP_LostFocus_lib drops the record.
            SP_NdecSais = SP_NdecSais + 1
            If SP_NdecSais > SP_NmaxDecSais Then
                ' The array grows to upper bound SP_NdecSais, one slot more than the record count.
                ' SP_NmaxDecSais remembers that bound, so slots freed by SupprimerDecSais are
                ' reused without resizing.
                ReDim Preserve SP_TdecSais(SP_NdecSais)
                SP_NmaxDecSais = SP_NdecSais
            End If

            SP_TdecSais(SP_NdecSais - 1).pos = posDeb
            SP_TdecSais(SP_NdecSais - 1).qte = iQte
            SP_TdecSais(SP_NdecSais - 1).acte = sActeSaisi
            SP_TdecSais(SP_NdecSais - 1).coef = sCoefSaisi

            SP_TdecSais(SP_NdecSais - 1).acte_equiv = sActeEquivR
            SP_TdecSais(SP_NdecSais - 1).prix_acte = dPrixActeR
            SP_TdecSais(SP_NdecSais - 1).complement_prest = sComplementPrest
            SP_TdecSais(SP_NdecSais - 1).qualif_depense = sQualifDepense

        End If
    End Sub

    'Fonction recherchant dans la base les infos pour un acte (les retournant dans les variables de sortie)
    'Retourne 0 si l'acte n'existe pas
    'Retourne 1 si l'acte existe et que le coefficient n'est pas autorisé
    'Retourne 2 si l'acte existe et que le coefficient est autorisé
    'Retourne 3 si l'acte est un alias, décomposé par un appel récursif
    'Le parametre iNbreAppelsRecurs est nécessaire pour la fonction VerifSaisiePresta lors des appels récursifs
    Public Function RechercheActe(ByRef posDeb As Short,
                                  ByRef posFin As Short,
                                  ByRef pActe As String,
                                  ByRef iQteMultiplicative As Integer,
                                  ByRef iNbreAppelsRecurs As Short,
                                  ByRef pActeEquivR As String,
                                  ByRef dPrixActeR As Double,
                                  ByRef pComplementPrestR As String,
                                  ByRef pQualifDepenseR As String,
                                  ByRef indicesaisie As Short) As Short

        'Controle existence table Prestations
        If pActe = "" Or IsDBNull(pActe) Or SP_Rs Is Nothing Then
            ' An empty code, or no open Prestations recordset, counts as an unknown act.
            Return 0
        End If

        SP_Rs.MoveFirst()
        ' Quotes are doubled for the DAO filter syntax, so a code containing an apostrophe still
        ' matches.
        SP_Rs.FindFirst("ACTE_SAISI = '" + Replace(pActe, "'", "''") + "'")
        'Test acte non trouvé dans la base
        If SP_Rs.NoMatch Then
            'test si CCAM
            If Len(pActe) = 7 And gestionCCAM Then 'CCAM ?

                ' Codes missing from Prestations are tried as CCAM codes only when they are 7
                ' characters long and gestionCCAM is set. Every CCAM outcome returns 1, so a
                ' coefficient typed after a CCAM code is marked, and the price stays 0.
                If CCAMmod.CCAM_ActeExiste(Strfse.facfse.ident.datfse, pActe) Then
                    If CC8(Strfse.facfse.ident.datfse, pActe) Then
                        pActeEquivR = ""
                        pComplementPrestR = " "
                        pQualifDepenseR = " "
                        dPrixActeR = 0
                        ' Only the qualifier differs between the two branches: N marks a CCAM act
                        ' that is not reimbursed.
                        If CCAM_Rembourse(pActe) = "Non pris en charge" Then
                            pQualifDepenseR = "N" 'CCAM non remboursable
                        End If
                        Return 1
                    Else 'acte de type classo
                        pActeEquivR = ""
                        pComplementPrestR = " "
                        pQualifDepenseR = " "
                        dPrixActeR = 0
                        Return 1
                    End If

                ElseIf CCAMmod.CCAM_ActeExisteHorsReferentiel(pActe) Then
                    pActeEquivR = ""
                    pComplementPrestR = " "
                    pQualifDepenseR = " "
                    dPrixActeR = 0
                    Return 1
                ElseIf lostFocus Then
                    ' Clearing lostFocus consumes the flag, so later acts in the same input skip
                    ' both this check and the telemedicine prescriber dialog.
                    lostFocus = False
                    'Si on a aperçu au moins une fois l'acte mais qu'il n'est pas dans le cabinet courant
                    If CCAM_ActeExiste_HorsCabinet(pActe) Then
                        pActeEquivR = ""
                        pComplementPrestR = " "
                        pQualifDepenseR = " "
                        dPrixActeR = 0
                        Return 1
                    End If
                End If

            End If

            Return (0)
        Else 'Acte trouvé dans la table Prestations

            'Traitement spécifique au lost focus
            'Appel la boite de dialogue de sélection du prescripteur
            If lostFocus Then

                'Si la liste des actes de télémédecine n'est pas chargée, on l'extrait de la base
                If structures_publiques_fse.listeActesTelemedecine Is Nothing Then structures_publiques_fse.listeActesTelemedecine = Interface_entree_librairie.getListeActesTelemedecine()

                'Dans le cas où on utilise un alias on doit décoder l'acte avant
                Dim acteTFORM As String = pActe
                ' For an alias, ACTE holds the expanded text, and the telemedicine list is matched
                ' against it instead of the typed code.
                If videsinull(SP_Rs.Fields("ACTE")).Length > 0 Then
                    acteTFORM = SP_Rs.Fields("ACTE").Value
                End If

                'Si la variable lostfocus=true et que l'acte est un acte de télémédecine
                If structures_publiques_fse.listeActesTelemedecine.Contains(acteTFORM) Then
                    ' Cleared before the dialog, so the prescriber choice is shown at most once
                    ' per lost focus, even with several telemedicine acts or alias expansions.
                    lostFocus = False
                    'Affiche choix prescripteur
                    interface_librairie.afficheChoixPrescripteur(True)
                End If
            End If

            'Teste si le coefficient est autorisé
            If SP_Rs.Fields("COEF_AUTORISE").Value = False Then
                'Teste proprietes acte(saisi egal à dans base)
                If SP_Rs.Fields("ACTE").Value = SP_Rs.Fields("ACTE_SAISI").Value Then
                    If IsDBNull(SP_Rs.Fields("ACTE_EQUIV").Value) Then
                        pActeEquivR = ""
                    Else
                        pActeEquivR = SP_Rs.Fields("ACTE_EQUIV").Value
                    End If
                    dPrixActeR = tarifactuelselondate(SP_Rs, indicesaisie)

                    If IsDBNull(SP_Rs.Fields("COMPLEMENT_PREST").Value) Then
                        pComplementPrestR = " "
                    Else
                        pComplementPrestR = SP_Rs.Fields("COMPLEMENT_PREST").Value
                    End If

                    If IsDBNull(SP_Rs.Fields("QUALIF_DEPENSE").Value) Then
                        pQualifDepenseR = " "
                    Else
                        pQualifDepenseR = SP_Rs.Fields("QUALIF_DEPENSE").Value
                    End If

                    Return (1)
                Else 'Teste proprietes acte(saisi different de la base ie trouvé grace à un alias)
                    'Appel recursif de verif_prest puis renvoi de code erreur
                    If Not IsDBNull(SP_Rs.Fields("ACTE").Value) Then
                        ' ACTE holds the alias expansion, which is checked as a new input with the
                        ' same posDeb and posFin. The alias quantity, passed as
                        ' iQteMultiplicative, multiplies every expanded quantity. Example: a typed
                        ' 2*X, where X expands to 3*C+V, stores C with quantity 6 and V with
                        ' quantity 2. Offsets marked inside the expansion are positions in that
                        ' string. The nested lookups move SP_Rs, so no field may be read from it
                        ' after this call.
                        Call VerifSaisiePresta(posDeb, posFin, 1, Len(SP_Rs.Fields("ACTE").Value), SP_Rs.Fields("ACTE").Value, iQteMultiplicative, iNbreAppelsRecurs, indicesaisie)
                    Else
                        ' With a null ACTE, the call exits at once because SubposFin is 0. The
                        ' alias then stores no act and marks no error.
                        Call VerifSaisiePresta(posDeb, posFin, 1, 0, "", iQteMultiplicative, iNbreAppelsRecurs, indicesaisie)
                    End If
                    ' Returning 3 makes DecompPresta drop the alias itself, because its acts were
                    ' already stored by the recursive call.
                    Return 3

                End If

            Else 'Coefficient autorisé
                ' An entry with COEF_AUTORISE true is priced as itself, even when ACTE differs
                ' from ACTE_SAISI. Only entries without a coefficient are expanded as aliases.
                If IsDBNull(SP_Rs.Fields("ACTE_EQUIV").Value) Then
                    pActeEquivR = ""
                Else
                    pActeEquivR = SP_Rs.Fields("ACTE_EQUIV").Value
                End If

                dPrixActeR = tarifactuelselondate(SP_Rs, indicesaisie)

                If IsDBNull(SP_Rs.Fields("COMPLEMENT_PREST").Value) Then
                    pComplementPrestR = " "
                Else
                    pComplementPrestR = SP_Rs.Fields("COMPLEMENT_PREST").Value
                End If

                If IsDBNull(SP_Rs.Fields("QUALIF_DEPENSE").Value) Then
                    pQualifDepenseR = " "
                Else
                    pQualifDepenseR = SP_Rs.Fields("QUALIF_DEPENSE").Value
                End If

                Return (2)

            End If
        End If


    End Function

    'Fonction recherchant dans la base la présence éventuelle de la combinaison lettre+cle pour un acte
    'Renvoie 0 si la combinaison n'a pas été trouvé, -1 si elle a été trouvé
    Public Function RechercheLettreCle(ByRef pActe As String) As Short
        ' The function returns -1, the value of True, when the code is found, so callers test for
        ' non-zero.
        If pActe = "" Or IsDBNull(pActe) Then
            RechercheLettreCle = 0
            Exit Function
        End If

        'Ajout 05-2015 pour permettre de reconnaitre une lettre clé CCAM
        If Strfse.facfse.ident.date_fse_ok Then
            ' A CCAM match needs a valid claim date and skips the coefficient check made on the
            ' Prestations table.
            If CCAMmod.CCAM_ActeExiste(Strfse.facfse.ident.datfse, pActe) Then
                RechercheLettreCle = -1
                Exit Function
            End If
        End If

        'Controle existence table Prestations
        If SP_Rs Is Nothing Then
            RechercheLettreCle = 0
            Exit Function
        End If
        SP_Rs.MoveFirst()
        SP_Rs.FindFirst("ACTE_SAISI = '" + Replace(pActe, "'", "''") + "'")
        If SP_Rs.NoMatch Then
            RechercheLettreCle = 0
        ElseIf SP_Rs.Fields("COEF_AUTORISE").Value = False Then
            ' A Prestations entry that refuses a coefficient is not a key letter, so digits after
            ' it stay part of the act.
            RechercheLettreCle = 0
        Else
            RechercheLettreCle = -1
        End If
    End Function

    'Fonction supprimant de SP_TdecSais tous les enregistrements à partir de la position posDeb
    'note posDeb est NULL si on doit supprimer tous les enreg
    Public Sub SupprimerDecSais(ByRef posDeb)
        ' posDeb has no type, so Nothing compares as 0, every slot matches and the whole table is
        ' cleared.
        Dim i As Short

        If SP_TdecSais Is Nothing Then
            ReDim SP_TdecSais(0)
            SP_NdecSais = 0
            Exit Sub
        End If
        ' The loop starts at index SP_NdecSais, the spare slot past the last record. Walking
        ' backwards lets a run of cleared slots at the end shrink SP_NdecSais one by one. Cleared
        ' slots further in stay as pos 0 holes.
        For i = SP_NdecSais To 0 Step -1
            If SP_TdecSais(i).pos >= posDeb Then
                SP_TdecSais(i).pos = 0
                SP_TdecSais(i).qte = 0
                SP_TdecSais(i).acte = ""
                SP_TdecSais(i).coef = ""
                SP_TdecSais(i).acte_equiv = ""
                SP_TdecSais(i).prix_acte = 0
                SP_TdecSais(i).complement_prest = " "
                SP_TdecSais(i).qualif_depense = " "
                If i = SP_NdecSais - 1 Then
                    SP_NdecSais = SP_NdecSais - 1
                End If
            End If
        Next i
    End Sub

    'Procédure enregistrant les erreurs dans les tableaux
    Public Sub PositionnerErreurs(ByRef debut As Short, ByRef fin As Short)
        ' This follows the same growth rule as SP_TdecSais: upper bound SP_NposErr, with
        ' SP_NmaxPosErr as the largest bound reached.
        SP_NposErr = SP_NposErr + 1
        If SP_NposErr > SP_NmaxPosErr Then
            ReDim Preserve SP_TposErr(SP_NposErr)
            SP_NmaxPosErr = SP_NposErr
        End If
        SP_TposErr(SP_NposErr - 1).posDeb = debut
        SP_TposErr(SP_NposErr - 1).posFin = fin
        SP_NbrErr = SP_NbrErr + 1
    End Sub

    'Procédure qui efface dans les tableaux les position d'erreur dont le début est égale ou supérieure à posDeb
    Public Sub SupprimerErreurs(ByRef posDeb As Short)
        Dim i As Short

        If SP_TposErr Is Nothing Then
            SP_NbrErr = 0
            SP_NposErr = 0
            Exit Sub
        End If
        For i = SP_NposErr To 0 Step -1
            If SP_TposErr(i).posDeb >= posDeb Then
                SP_TposErr(i).posDeb = 0
                SP_TposErr(i).posFin = 0
                ' SP_NposErr shrinks only for trailing slots, while SP_NbrErr drops for each
                ' cleared slot.
                If i = SP_NposErr - 1 Then
                    SP_NposErr = SP_NposErr - 1
                End If
                SP_NbrErr = SP_NbrErr - 1
            End If
        Next i
    End Sub

End Module
