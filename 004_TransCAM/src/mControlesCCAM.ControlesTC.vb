Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module mControlesCCAM

    '----------------------------------------------------------------------------
    'TC1     |action de prevention             |3430   |taux et justification
    '----------------------------------------------------------------------------
    Public Function TC1(ByRef dateacte As Object, ByRef presta As String, ByRef otaux As Short, ByRef ojust As String) As Boolean
        Dim s As String
        Dim retour As Integer
        ' The 10000-character buffer must match the length passed to FISISV_RecupStruct; change
        ' both together.
        Dim valflux As New Compatibility.VB6.FixedLengthString(10000)
        Dim OKok As Boolean

        ' Without the prevention flag, no rule is called, otaux and ojust are left untouched, and
        ' the result is False.
        If Not facfse.ident.actionprevention Then
            OKok = False
        Else
            retour = FISISV_SRT_CommencerZoneEntree()
            Call TrapSSVError(retour, -1, "")

            'envoi de l'acte de prevention
            '=> numero de ligne
            '=> Date des soins
            '=> Code prestation
            '=> top prevention O/N
            gsvmotcle.SupprimerChamps()
            gsvmotcle.TypeDeGroupe = 3430
            gsvmotcle.AjouterChamp(VB6.Format(1, "###0")) 'r1 cle ###0
            gsvmotcle.AjouterChamp(VB6.Format(CDate(dateacte), "yyyymmdd0000")) 'r2 date
            gsvmotcle.AjouterChamp(presta) 'r3 #######
            ' Inside this branch actionprevention is already true, so the top is always sent as
            ' "O".
            If facfse.ident.actionprevention Then
                gsvmotcle.AjouterChamp("O")
            Else
                gsvmotcle.AjouterChamp("N")
            End If

            ' completer la zone d'entree à partir de la structure gsvMotcle
            retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
            s = "C-ExoPrevention"
            'lancement du controle de prevention
            retour = FISISV_SRT_AppliquerRegle(s)
            Call TrapSSVError(retour, 0, "")

            OKok = False
            ' Besides 0, these two return codes still lead to reading the reply.
            If (retour = 0 Or retour = 53522 Or retour = 53525) Then
                'retour message
                retour = FISISV_RecupStruct(0, valflux.Value, 10000)
                gsvmotcle.Buffer = valflux.Value

                ' Only a 3431 group with a non-empty rate counts as an answer. Any other group
                ' leaves the outputs unchanged and returns False.
                Select Case gsvmotcle.TypeDeGroupe
                    Case 3431
                        'Affectation d'un groupe informations response
                        If gsvmotcle(1) <> "" Then
                            ' Val gives 0 for a non-numeric rate, and CShort throws above 32767.
                            otaux = CShort(Val(gsvmotcle(1)))
                            ojust = gsvmotcle(2)
                            OKok = True
                        End If
                    Case Else
                End Select
            End If
        End If
        TC1 = OKok

    End Function

    '----------------------------------------------------------------------------
    'TC2     |TC3    |DTAC00   |TE     |3400   |mode traitement accorde     |NP |   Code convention EV
    '        |       |DTAC01   |       |       |montant tarif                         |   Code convention PS
    '        |       |         |       |3421   |base remboursement AM                |montants de la prestation
    '----------------------------------------------------------------------------
    Public Function TC2TC3(ByRef ligneacte As Object, ByRef codeconvention As String, ByRef dateacte As Object, ByRef presta As String, ByRef prestaCCAM As Boolean, ByRef baseremb As Double, ByRef baserembhorsforfait As Double, ByRef baserembthAMO As Double, ByRef otaux As Short, ByRef ojust As String) As Boolean
        Dim s As String
        Dim retour As Integer
        Dim valflux As New Compatibility.VB6.FixedLengthString(10000)
        Dim OKok As Boolean

        retour = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(retour, -1, "")

        'Envoi des informations generales
        '=> Code convention PS
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        ' The executing fund code is formatted with up to three digits and no padding.
        gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0")) 'r2 cle  ##0

        ' completer la zone d'entree à partir de la structure gsvMotcle
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        Call TrapSSVError(retour, -1, "")

        ' When prestaCCAM is false, only the 3400 group is sent before the rule runs.
        If prestaCCAM Then
            'envoi de l'acte
            '=> numero de ligne
            '=> Date des soins
            '=> Code ccam
            '=> acte nouveau ne / exonerant hors facture
            gsvmotcle.SupprimerChamps()
            ' The 3440 group is sent before the amounts in 3421. Both are keyed by the same
            ' ligneacte.
            gsvmotcle.TypeDeGroupe = 3440
            gsvmotcle.AjouterChamp(VB6.Format(ligneacte, "###0")) 'r1 cle ###0
            gsvmotcle.AjouterChamp(VB6.Format(CDate(dateacte), "yyyymmdd0000")) 'r2 date
            gsvmotcle.AjouterChamp(presta) 'r3 #######
            If facfse.ident.actenouveaune Then
                gsvmotcle.AjouterChamp("N")
            ElseIf facfse.ident.acteexoneranthorsfact Then
                gsvmotcle.AjouterChamp("E")
            Else
                gsvmotcle.AjouterChamp("")
            End If

            ' completer la zone d'entree à partir de la structure gsvMotcle
            retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        End If

        If prestaCCAM Then
            'envoi des montants de la prestation
            gsvmotcle.SupprimerChamps()
            gsvmotcle.TypeDeGroupe = 3421
            gsvmotcle.AjouterChamp(VB6.Format(ligneacte, "###0")) 'r1 cle ###0
            ' Amounts are sent as whole hundredths, e.g. 23.45 becomes "2345". The same scaling is
            ' used in TC4TC5.
            gsvmotcle.AjouterChamp(VB6.Format(baseremb * 100, "######0")) 'r2 num
            gsvmotcle.AjouterChamp(VB6.Format(baserembhorsforfait * 100, "######0")) 'r3 num
            gsvmotcle.AjouterChamp(VB6.Format(baserembthAMO * 100, "######0")) 'r4 num

            ' completer la zone d'entree à partir de la structure gsvMotcle
            retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        End If

        s = "C-ExoActe" 'paragraph 2.1.4
        'lancement du controle CCAM
        retour = FISISV_SRT_AppliquerRegle(s)
        Call TrapSSVError(retour, 0, "")

        OKok = False
        If retour = 0 Then

            'retour message
            retour = FISISV_RecupStruct(0, valflux.Value, 10000)
            gsvmotcle.Buffer = valflux.Value

            Select Case gsvmotcle.TypeDeGroupe
                Case 3431
                    'Affectation d'un groupe informations response
                    If gsvmotcle(1) <> "" Then 'la replique ssv force le taux
                        ' This is an implicit conversion under Option Strict Off. A non-numeric
                        ' reply throws here, where TC1 goes through Val and gets 0.
                        otaux = gsvmotcle(1)

                        ojust = gsvmotcle(2)
                        OKok = True
                    End If
                Case Else
            End Select

            'retour replique exoneration de l'acte
            retour = FISISV_RecupStruct(1, valflux.Value, 10000)
            gsvmotcle.Buffer = valflux.Value

            Select Case gsvmotcle.TypeDeGroupe
                Case 3441
                    ' The exemption flag stored here is what TC4TC5 sends back in group 3441. If
                    ' it is empty there, "N" is sent instead.
                    facfse.prest(CInt(ligneacte)).topexofacture = gsvmotcle(1)
                Case Else
            End Select

        End If
        TC2TC3 = OKok

    End Function

    Public Function TC4TC5(ByRef codeconvention As String) As Boolean
        Dim s As String
        Dim retour As Integer
        Dim cpt As Integer
        Dim valflux As New Compatibility.VB6.FixedLengthString(10000)
        Dim m As Integer
        Dim nact As Integer
        Dim nactivrej As Integer
        Dim nplace As Integer
        Dim nplacepres As Integer
        Dim nplacerej As Integer
        Dim np As Integer

        retour = FISISV_SRT_CommencerZoneEntree()
        Call TrapSSVError(retour, -1, "")

        'Envoi des informations generales
        '=> Code convention PS
        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0")) 'r2 cle  ##0

        ' completer la zone d'entree à partir de la structure gsvMotcle
        retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

        Call TrapSSVError(retour, -1, "")
        'compteur de prestations CCAM controlees
        nact = 0
        nactivrej = 0
        nplace = 0
        nplacepres = 0
        nplacerej = 0
        np = 0
        cpt = 0
        Do
            ' The first entry with an empty date ends the scan. Entries after it are never sent,
            ' even if they are filled.
            If saisiefse(cpt).datesaisie = "" Then
                Exit Do
            End If
            If saisiefse(cpt).prestasaisie <> "" And saisiefse(cpt).datesaisie <> "" Then
                m = 0
                Do

                    ' When benec or situec is not positive, nothing is sent for any m, though the
                    ' loop still runs its full count.
                    If (benec > 0) And (situec > 0) Then

                        ' A zero in prestfac ends this entry's list, so facfse.prest index 0 is
                        ' never sent from here.
                        If saisiefse(cpt).prestfac(m) = 0 Then
                            Exit Do
                        End If

                        If facfse.prest(saisiefse(cpt).prestfac(m)).prestaCCAM = True Then
                            nact = nact + 1
                            'envoi des informations generales 1
                            '=> Code PRESTATION
                            '=> Date des soins
                            '=> Code ccam
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3450
                            ' The key is the facfse.prest index padded to four digits, e.g. 12
                            ' gives "0012". Every group for the same line must carry the same key.
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(cpt).prestfac(m), "0000")) 'r1 cle 0000

                            gsvmotcle.AjouterChamp(VB6.Format(CDate(saisiefse(cpt).datesaisie), "yyyymmdd0000")) 'r2 cle  date

                            gsvmotcle.AjouterChamp(facfse.prest(saisiefse(cpt).prestfac(m)).presta_Renamed) 'r3 #######

                            ' completer la zone d'entree à partir de la structure gsvMotcle
                            retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                            np = np + 1

                            'envoi des montants de la prestation
                            '=> Code PRESTATION
                            '=> bases de remboursement
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3421

                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(cpt).prestfac(m), "0000")) 'r1 cle 0000
                            gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(cpt).prestfac(m)).baseremb * 100, "######0")) 'r2 num
                            gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(cpt).prestfac(m)).baserembhorsforfait * 100, "######0")) 'r3 num
                            gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(cpt).prestfac(m)).baserembthAMO * 100, "######0")) 'r4 num

                            ' completer la zone d'entree à partir de la structure gsvMotcle
                            retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

                            'envoi des informations generales 2
                            '=> Code PRESTATION
                            '=> taux de remboursement
                            '=> code justification
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3431
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(cpt).prestfac(m), "0000")) 'r1 cle 0000
                            ' CRPCEN -> on envoie le taux sans la part CRPCEN

                            If Val(vbcartevitale.VITALE.assure.Fields(vbcartevitale.VITALE_CODE_REGIME)) = 10 Then '10 = sans org cpam

                                ' The rate is formatted "##0", so values up to 100 go out as plain
                                ' integers.
                                gsvmotcle.AjouterChamp(VB6.Format(enlevetauxCRPCEN(facfse.prest(saisiefse(cpt).prestfac(m)).tauxremb, Trim(facfse.prest(saisiefse(cpt).prestfac(m)).regroupementCCAM)), "##0")) 'r2 ##0
                            Else
                                gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(cpt).prestfac(m)).tauxremb, "##0")) 'r2 ##0
                            End If

                            gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(cpt).prestfac(m)).codjustifCCAM, "0")) 'r3 0

                            ' completer la zone d'entree à partir de la structure gsvMotcle
                            retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

                            'envoi des informations generales 3
                            '=> Code PRESTATION
                            '=> Code exoneration du ticket moderateur
                            gsvmotcle.SupprimerChamps()
                            gsvmotcle.TypeDeGroupe = 3441
                            gsvmotcle.AjouterChamp(VB6.Format(saisiefse(cpt).prestfac(m), "0000")) 'r1 cle 0000

                            ' An empty or blank exemption flag is sent as "N", so the field is
                            ' never empty.
                            If Trim(videsichrz(facfse.prest(saisiefse(cpt).prestfac(m)).topexofacture)) = "" Then
                                gsvmotcle.AjouterChamp("N")
                            Else
                                gsvmotcle.AjouterChamp(Trim(videsichrz(facfse.prest(saisiefse(cpt).prestfac(m)).topexofacture))) 'r2 toptm O/N
                            End If

                            ' completer la zone d'entree à partir de la structure gsvMotcle
                            retour = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                        End If
                    End If
                    m += 1
                Loop While m <= 201
            End If
            cpt += 1
        Loop While cpt <= 201
        TC4TC5 = False
        ' With no CCAM line sent, the exemption rule is not applied and no reply is read.
        If nact > 0 Then
            s = "C-exofacture" 'lancement du controle de l'exoneration
            retour = FISISV_SRT_AppliquerRegle(s)
            Call TrapSSVError(retour, 0, "")
            If retour > 0 Then
                retour = retour
            End If
            If retour = 0 Then

                ' One reply structure is read for each CCAM line sent, plus one more. Indexes run
                ' from 0, so the last read is index nact.
                For cpt = 1 To nact + nactivrej + nplacepres + 1
                    retour = FISISV_RecupStruct(cpt - 1, valflux.Value, 10000)
                    gsvmotcle.Buffer = valflux.Value

                    Select Case gsvmotcle.TypeDeGroupe
                        Case 3461

                            'c'est un message d'erreur
                            Select Case gsvmotcle(0)
                                Case "1" 'element de syntaxe : nomenclature absente
                                Case "2" 'element de syntaxe : position felurique invalide
                                Case "3" 'element de syntaxe : position felurique obligatoire
                                Case "4" ' element de syntaxe : position felurique format
                                Case Else
                            End Select

                        Case 3431
                            'Affectation d'un groupe informations response
                            If facfse.prest(CInt(Val(gsvmotcle(0)))).donneeforcee(0) = False Then 'on n'a pas force le tarif du depart (saisie DP)
                                facfse.prest(CInt(Val(gsvmotcle(0)))).codjustifCCAM = gsvmotcle(2)
                                facfse.prest(CInt(Val(gsvmotcle(0)))).tauxremb = gsvmotcle(1)
                                ' CRPCEN -> remettre le taux
                                If Val(vbcartevitale.VITALE.assure.Fields(vbcartevitale.VITALE_CODE_REGIME)) = 10 Then '10 = sans org cpam

                                    facfse.prest(CInt(Val(gsvmotcle(0)))).tauxremb = ajoutetauxCRPCEN(facfse.prest(CInt(Val(gsvmotcle(0)))).tauxremb, Trim(facfse.prest(CInt(Val(gsvmotcle(0)))).regroupementCCAM))

                                End If
                            End If
                        Case 3531
                            ' Debug.Print is compiled out of Release builds, so a 3531 reply
                            ' leaves no trace there.
                            Debug.Print("ATTENTION : Traitement TC4TC5 non effectué")
                        Case Else
                    End Select
                Next cpt

                TC4TC5 = True
            Else
                TC4TC5 = False
            End If
        Else
            TC4TC5 = True
        End If

    End Function
End Module
