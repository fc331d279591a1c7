Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module mControlesCCAM

    ''' <summary>
    ''' Sends every line of facfse.wprestCCAM, 1 to wmaxLignCCAM, dated d, to the C-Base rule and
    ''' writes the bases back by position.
    ''' </summary>
    Function BC99_Work(ByRef codeconvention As String, ByRef d As Date) As Boolean
        '---CALCUL LA BASE DE REMBOURSEMENT SUR LES ACTES DE LA NOMENCLATURE
        'UNIQUEMENT DANS LE CAS DES FACTURES CCAM SEPARES OU EXTRA
        '---D'UN ACTE CORRESPONDANT A LA LIGNE DE FACTURE COURANTE
        'PARAMETRE correspondanceau/3400 12-3405
        'EMISSION DU/3420 25-2 12-7 32-20CL 52-16CL 68-4 72-7 79-4CL 83-6CL 89-1 97-2 99-4CL 103-3CL 106-4CL 110-1 115-7 122-11 133-11 144-1 149-1 150-6  (figures : changemenbts de ligne)
        '                                           25-2 (base total acte transm)   32-20 (trans/idf)     52-16 trans/idf ACTENUMEN2846    79-4 bloc        99-4 trans/idf          110-1 trans/idf     /3500 110-1 (compl.type)       122-11 (compl.particulopart 144-1 (compl.granuleuse) 150-6 (compl.codeassurance)
        '                                           /3405
        'EMISSION DU/3411 25-4  12-4 68-1 106-1
        'EMISSION DU/118 34-6
        'EMISSION DU/119 34-6
        'RECO DU 3424

        Dim erreurcaisse As Integer
        ' The buffer size here must match the 10000 passed to FISISV_RecupStruct.
        Dim alptrseg As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(10000)

        BC99_Work = False
        ' Without a valid CPS situation nothing is sent and the function returns False.
        If (vbcartecps.situec > 0) Then       'carte CPS valide
            erreurcaisse = Fisisv32.FISISV_SRT_CommencerZoneEntree
            TrapSSVError(erreurcaisse)

            'CONVENTION
            gsvmotcle.SupprimerChamps()
            ' The convention group must be the first one in the input zone, ahead of every act
            ' group.
            gsvmotcle.TypeDeGroupe = 3400   'START
            gsvmotcle.AjouterChamp(codeconvention)   'code convention
            gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))  'code caisse executant
            erreurcaisse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
            TrapSSVError(erreurcaisse)

            'ACTE/ASSOCIATION/MRT
            For i = 1 To wmaxLignCCAM

                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3420  'groupe de l'emission
                gsvmotcle.AjouterChamp(Trim(CStr(i)))   'index table pour récupéré les infos
                gsvmotcle.AjouterChamp(VB6.Format(d, "yyyymmdd0000"))  'date
                gsvmotcle.AjouterChamp(VB6.Format(saisiefse(indc).lieuexec, "0"))  'lieu exec
                ' Sent empty so that the fields after it keep their position.
                gsvmotcle.AjouterChamp("")   'code tarif

                gsvmotcle.AjouterChamp(facfse.wprestCCAM(i).wacteCCAM)
                gsvmotcle.AjouterChamp(facfse.wprestCCAM(i).wactiviteCCAM)
                gsvmotcle.AjouterChamp(facfse.wprestCCAM(i).wphasetraitementCCAM)
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(i).wmodCCAM.modAMO(1)))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(i).wmodCCAM.modAMO(2)))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(i).wmodCCAM.modAMO(3)))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(i).wmodCCAM.modAMO(4)))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(i).wassociationCCAM))
                ' Fields are read by position, so the order of these calls must match group 3420.
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(i).wremboursementexceptionnelCCAM))
                gsvmotcle.AjouterChamp(Trim(facfse.wprestCCAM(i).wsupplementchargeCCAM))

                ' A blank executant on the line falls back to fields 8 and 9 of the current CPS
                ' situation.
                If Trim(saisiefse(indc).executantligne.numident) = "" Then
                    gsvmotcle.AjouterChamp(vbcartecps.situcps(vbcartecps.situec).Fields(8))     'le numero identifiant
                    gsvmotcle.AjouterChamp(vbcartecps.situcps(vbcartecps.situec).Fields(9))     'clé du numéro identifiant
                Else
                    gsvmotcle.AjouterChamp(Trim(saisiefse(indc).executantligne.numident))     'le numero identifiant
                    gsvmotcle.AjouterChamp(Trim(saisiefse(indc).executantligne.cleident))     'clé du numéro identifiant
                End If
                erreurcaisse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

                'PRIX
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3411  'groupe de l'emission
                gsvmotcle.AjouterChamp(Trim(CStr(i)))   'index table pour récupéré les infos
                ' The formatted string is turned back into a number by implicit conversion under
                ' Option Strict Off, e.g. 23.5 becomes "23.50" and then 2350.
                gsvmotcle.AjouterChamp(Trim(CStr(VB6.Format(facfse.wprestCCAM(i).wprixunitaire, "###0.00") * 100)))   'prix unitaire, en centime
                erreurcaisse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                TrapSSVError(erreurcaisse)

            Next i
            erreurcaisse = FISISV_SRT_AppliquerRegle("C-Base")
            TrapSSVError(erreurcaisse, 0)
            ' Results are read only when the rule returns 0, so a failed rule leaves every amount
            ' as it was.
            If erreurcaisse = 0 Then
                For i = 1 To wmaxLignCCAM
                    ' The results are read in the order they were sent, and result i-1 is written
                    ' to line i by position only.
                    erreurcaisse = FISISV_RecupStruct(i - 1, alptrseg.Value, 10000)
                    gsvmotcle.Buffer = alptrseg.Value
                    Select Case gsvmotcle.TypeDeGroupe
                        Case 3421   'LES BASES
                            ' Same rule as for facfse.prest: flag 2 set keeps the base entered by
                            ' hand.
                            If facfse.wprestCCAM(i).wdonneeforcee(2) = False Then
                                facfse.wprestCCAM(i).wbaseremb = Val(gsvmotcle.Champ(1)) / 100
                                facfse.wprestCCAM(i).wbaserembthAMO = Val(gsvmotcle.Champ(3)) / 100
                            Else
                                facfse.wprestCCAM(i).wbaserembthAMO = facfse.wprestCCAM(i).wbaseremb
                            End If
                            ' The out-of-package base is always taken from the result, forced or
                            ' not.
                            facfse.wprestCCAM(i).wbaserembhorsforfait = Val(gsvmotcle.Champ(2)) / 100
                        Case 3531   'recuperation des bases de remboursement : regle BC67
                               'donneeforce OK 19dec06
                            Debug.Print("ATTENTION : BC99_Work non effectué :")
                        Case Else
                    End Select
                Next i
                BC99_Work = True
            End If
        End If
    End Function


    ''' <summary>
    ''' Sends every CCAM act of the entered lines to the C-Base rule and updates the bases, the
    ''' amount paid and the AMO share of each act.
    ''' </summary>
    Function BC99(ByRef codeconvention As String) As Boolean
        '---CALCUL LA BASE DE REMBOURSEMENT SUR LES ACTES DE LA NOMENCLATURE
        '---ET POUR LA GENERATION DES ORDRES DE FACTURATION
        '---OU A DEFAUT SUR LES ACTES CCAM A COUVRIR

        'PARAMETRE correspondanceau/3400 12-3405
        'EMISSION DU/3420 25-2 12-7 32-20CL 52-16CL 68-4 72-7 79-4CL 83-6CL 89-1 97-2 99-4CL 103-3CL 106-4CL 110-1 115-7 122-11 133-11 144-1 149-1 150-6  (figures : changemenbts de ligne)
        '                                           25-2 (base total acte transm)   32-20 (trans/idf)     52-16 trans/idf ACTENUMEN2846    79-4 bloc        99-4 trans/idf          110-1 trans/idf     /3500 110-1 (compl.type)       122-11 (compl.particulopart 144-1 (compl.granuleuse) 150-6 (compl.codeassurance)
        '                                           /3405
        'EMISSION DU/3411 25-4  12-4 68-1 106-1
        'EMISSION DU/118 34-6
        'EMISSION DU/119 34-6

        'IDF MRT la RECO 3424

        Dim alpnbr As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(10000)
        Dim erreurcaisse As Integer

        erreurcaisse = Fisisv32.FISISV_SRT_CommencerZoneEntree
        TrapSSVError(erreurcaisse)

        'CONVENTION
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400   'START
        gsvmotcle.AjouterChamp(codeconvention)   'code convention
        gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))  'code caisse executant
        erreurcaisse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        TrapSSVError(erreurcaisse)

        Dim wnbr As Integer
        Dim inbr, ipr As Integer
        Dim indc As Integer

        'ACTE/ASSOCIATION/MRT
        wnbr = 0
        indc = 0
        Do
            ' The first entry with an empty date ends the scan. Entries after it are never sent.
            If saisiefse(indc).datesaisie = "" Then Exit Do
            If saisiefse(indc).prestasaisie <> "" And saisiefse(indc).datesaisie <> "" Then
                ipr = 0
                ' Each entry holds up to 202 act indexes, and a 0 ends its list.
                For ipr = 0 To 201
                    ' Without a valid beneficiary and CPS situation nothing is sent and wnbr stays
                    ' 0.
                    If (vbcartevitale.benec >= 1 And vbcartecps.situec >= 1) Then   'porteur valide
                        If saisiefse(indc).prestfac(ipr) = 0 Then
                            Exit For
                        End If
                        If facfse.prest(saisiefse(indc).prestfac(ipr)).prestaCCAM Then
                            wnbr = wnbr + 1
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3420  'groupe de l'emission
                            ' This index is sent back in Champ(0) of each result. The results are
                            ' matched to facfse.prest through it, not through their order.
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(indc).prestfac(ipr), "###0"))   'index table pour récupéré les infos
                            gsvmotcle.AjouterChamp(VB6.Format(CDate(saisiefse(indc).datesaisie), "yyyymmdd0000"))  'date
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(indc).lieuexec, "0"))  'lieu exec
                            gsvmotcle.AjouterChamp("")   'code tarif

                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(indc).prestfac(ipr)).presta_Renamed)
                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(indc).prestfac(ipr)).activiteCCAM)
                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(indc).prestfac(ipr)).phasetraitementCCAM)
                            gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(indc).prestfac(ipr)).modCCAM.modAMO(1)))
                            gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(indc).prestfac(ipr)).modCCAM.modAMO(2)))
                            gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(indc).prestfac(ipr)).modCCAM.modAMO(3)))
                            gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(indc).prestfac(ipr)).modCCAM.modAMO(4)))
                            gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(indc).prestfac(ipr)).associationCCAM))
                            gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(indc).prestfac(ipr)).remboursementexceptionnelCCAM))
                            gsvmotcle.AjouterChamp(Trim(facfse.prest(saisiefse(indc).prestfac(ipr)).supplementchargeCCAM))

                            ' A blank executant on the line falls back to fields 8 and 9 of the
                            ' current CPS situation.
                            If Trim(saisiefse(indc).executantligne.numident) = "" Then
                                gsvmotcle.AjouterChamp(vbcartecps.situcps(vbcartecps.situec).Fields(8))     'le numero identifiant
                                gsvmotcle.AjouterChamp(vbcartecps.situcps(vbcartecps.situec).Fields(9))     'clé du numéro identifiant
                            Else
                                gsvmotcle.AjouterChamp(Trim(saisiefse(indc).executantligne.numident))     'le numero identifiant
                                gsvmotcle.AjouterChamp(Trim(saisiefse(indc).executantligne.cleident))     'clé du numéro identifiant
                            End If
                            erreurcaisse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

                            'PRIX
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3411  'groupe de l'emission
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(indc).prestfac(ipr), "###0"))   'index table pour récupéré les infos
                            ' The price goes in cents with no decimals, e.g. 23.50 becomes 2350.
                            ' The /100 on the results turns cents back into euros.
                            gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(indc).prestfac(ipr)).prixunitaire * 100, "######0"))   'prix unitaire, en centime
                            erreurcaisse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                            TrapSSVError(erreurcaisse)


                            'Forcage dans le cas des frais de déplacement
                            'ajout en fin de buffer
                            For inbr = 1 To facfse.prest(saisiefse(indc).prestfac(ipr)).nbforcageCCAM
                                gsvmotcle.SupprimerChamps()
                                gsvmotcle.TypeDeGroupe = 3530   'TRM3530
                                gsvmotcle.AjouterChamp(VB6.Format(saisiefse(indc).prestfac(ipr), "###0"))   'index table pour récupéré les infos
                                gsvmotcle.AjouterChamp(facfse.prest(saisiefse(indc).prestfac(ipr)).forcageCCAM(inbr))
                                erreurcaisse = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                                TrapSSVError(erreurcaisse)
                            Next inbr
                        End If
                    End If
                Next ipr
            End If
            indc = indc + 1
        Loop While indc <= 201
        ' With no CCAM act sent, the rule is not applied and no base is changed.
        If wnbr > 0 Then
            erreurcaisse = FISISV_SRT_AppliquerRegle("C-Base")
            TrapSSVError(erreurcaisse, 0)
            If erreurcaisse = 0 Then
                For i = 1 To wnbr
                    ' Results are indexed from 0, and wnbr of them are read, one for each act
                    ' sent.
                    erreurcaisse = FISISV_RecupStruct(i - 1, alpnbr.Value, 10000)
                    gsvmotcle.Buffer = alpnbr.Value
                    Select Case gsvmotcle.TypeDeGroupe
                        Case 3421   'LES BASES
                            ' Flag 2 set means the base was entered by hand, so the base from the
                            ' rule engine is thrown away and the AMO base is copied from the kept
                            ' base. Flag 2 cleared means both bases come from the response.
                            If facfse.prest(Val(gsvmotcle.Champ(0))).donneeforcee(2) = False Then 'si base remboursement forcée
                                facfse.prest(Val(gsvmotcle.Champ(0))).baseremb = CDbl(gsvmotcle.Champ(1)) / 100
                                facfse.prest(Val(gsvmotcle.Champ(0))).baserembthAMO = CDbl(gsvmotcle.Champ(3)) / 100
                            Else
                                facfse.prest(Val(gsvmotcle.Champ(0))).baserembthAMO = facfse.prest(Val(gsvmotcle.Champ(0))).baseremb
                            End If
                            ' The out-of-package base is always taken from the result, forced or
                            ' not.
                            facfse.prest(Val(gsvmotcle.Champ(0))).baserembhorsforfait = CDbl(gsvmotcle.Champ(2)) / 100

                            ' Runs before the cap below so that a line with no amount paid gets
                            ' the base instead of being capped to zero. A line qualified "G" is
                            ' left at zero.
                            If facfse.prest(Val(gsvmotcle.Champ(0))).montantpaye = 0 And facfse.prest(Val(gsvmotcle.Champ(0))).qualifdep <> "G" Then    'pas d'honoraire calculé, ni payé par O.C
                                facfse.prest(Val(gsvmotcle.Champ(0))).montantpaye = facfse.prest(Val(gsvmotcle.Champ(0))).baseremb 'on paie le praticien correctement
                            End If

                            ' Never reimburse on more than the practitioner is paid, unless the
                            ' line is qualified "G". Example: base 30.00 and amount paid 25.00
                            ' give a base of 25.00.
                            If facfse.prest(Val(gsvmotcle.Champ(0))).baseremb > facfse.prest(Val(gsvmotcle.Champ(0))).montantpaye Then                                                        'normalité on ne paye pas plus le praticien
                                If facfse.prest(Val(gsvmotcle.Champ(0))).qualifdep <> "G" Then
                                    facfse.prest(Val(gsvmotcle.Champ(0))).baseremb = facfse.prest(Val(gsvmotcle.Champ(0))).montantpaye
                                End If
                            End If
                            If facfse.prest(Val(gsvmotcle.Champ(0))).donneeforcee(4) = False Then
                                ' arrondi1 is applied to the base before the rate and to the
                                ' product after it. Example: base 25.00 at rate 70 gives 17.50.
                                ' Flag 4 set keeps a share entered by hand.
                                facfse.prest(Val(gsvmotcle.Champ(0))).rembamo = arrondi1(arrondi1(facfse.prest(Val(gsvmotcle.Champ(0))).baseremb) * facfse.prest(Val(gsvmotcle.Champ(0))).tauxremb / 100)
                            End If
                            ' A rate above 100 can push the share past the amount paid, so it is
                            ' capped. Example: 25.00 at rate 115 gives 28.75, which is cut back to
                            ' 25.00.
                            If facfse.prest(Val(gsvmotcle.Champ(0))).tauxremb > 100 And facfse.prest(Val(gsvmotcle.Champ(0))).rembamo > facfse.prest(Val(gsvmotcle.Champ(0))).montantpaye Then
                                facfse.prest(Val(gsvmotcle.Champ(0))).rembamo = facfse.prest(Val(gsvmotcle.Champ(0))).montantpaye
                            End If
                        ' For a 3531 result, the out-of-package base and the AMO base both take
                        ' the current base unchanged.
                        Case 3531   'recuperation des bases de remboursement : regle BC67
                               'donneeforce OK 19dec06
                            facfse.prest(Val(gsvmotcle.Champ(0))).baserembhorsforfait = facfse.prest(Val(gsvmotcle.Champ(0))).baseremb
                            facfse.prest(Val(gsvmotcle.Champ(0))).baserembthAMO = facfse.prest(Val(gsvmotcle.Champ(0))).baseremb
                        Case Else
                    End Select
                Next i
                BC99 = True
            Else
                ' The warning is shown once, only in interactive use, not while an XML invoice is
                ' processed or detail is loading.
                If trfsexml.encoursxml = False And gmanuelle.enchargementdetail = False And WARNING_BC99 = False Then
                    MsgBox("ATTENTION : Le référentiel CCAM n'a pas pu calculer la base de remboursement d'un ou plusieurs actes de la facture." & vbCrLf &
                        "Cette erreur est normale si vous avez associé des actes sans indiquer de code 'Association non prévue'." & vbCrLf &
                        vbCrLf & vbCrLf &
                        "Veuillez corriger les erreurs rencontrées à l'aide de l'écran de saisie détaillée.",
                        vbOKOnly + vbInformation, "TransCAM")
                    ' Nothing in this module clears this flag again.
                    WARNING_BC99 = True
                End If
                BC99 = False
            End If
        Else
            BC99 = True
        End If
    End Function

End Module
