' Fills an input zone for the Fisisv32 rules engine from CCAM billing data, applies a named rule,
' then reads the result structures back to update rates, justification codes and patient exemption
' flags. TC2TC3 handles a single act line, while TC4TC5 walks every entered line and the
' prestations billed on it. Both reuse the shared mdetailCCAM.gsvmotcle builder in the same cycle:
' clear its fields, set a group type, add fields, then pass Buffer and Taillebuffer to
' CompleterZoneEntree. The required order is CommencerZoneEntree, then the groups, then
' AppliquerRegle, then RecupStruct by block index from 0. The topexofacture flag written by TC2TC3
' is what TC4TC5 later sends in its 3441 groups.
Imports Microsoft.VisualBasic.Compatibility

Partial Module mControlesCCAM


    ''' <summary>
    ''' Returns True only when result block 0 is a 3431 group with a non-empty field 1, and only
    ''' then are otaux and ojust written. In every other case it returns the default False and
    ''' leaves both outputs untouched.
    ''' </summary>
    Public Function TC2TC3(ByRef ligneacte As Object, ByRef codeconvention As String, ByRef dateacte As Object, ByRef presta As String, ByRef prestaCCAM As Boolean, ByRef baseremb As Double, ByRef baserembhorsforfait As Double, ByRef baserembthAMO As Double, ByRef otaux As Short, ByRef ojust As String) As Boolean

        ' Receives each structure read back; its 10000-character size matches the length passed to
        ' RecupStruct.
        Dim ibuf As New Compatibility.VB6.FixedLengthString(10000)


        'on commence la zone
        Dim idiag As Integer = Fisisv32.FISISV_SRT_CommencerZoneEntree
        ' Must run before any CompleterZoneEntree call, so the groups below all land in a new
        ' zone.
        Fisisv32.TrapSSVError(idiag)


        ' The 3400 header group is always sent first, with the convention code and the executing
        ' caisse formatted without padding, so 5 becomes "5".
        mdetailCCAM.gsvmotcle.SupprimerChamps()
        mdetailCCAM.gsvmotcle.TypeDeGroupe = 3400
        mdetailCCAM.gsvmotcle.AjouterChamp(codeconvention)
        mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(vbCartecps.CaisseExecutant, "##0"))
        idiag = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
        Fisisv32.TrapSSVError(idiag)

        ' The 3440 group is sent only for CCAM acts: line number, then the act date as eight
        ' digits followed by "0000", then the prestation code.
        If prestaCCAM = True Then
            mdetailCCAM.gsvmotcle.SupprimerChamps()
            mdetailCCAM.gsvmotcle.TypeDeGroupe = 3440
            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(ligneacte, "###0"))
            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(CDate(dateacte), "yyyymmdd0000"))
            mdetailCCAM.gsvmotcle.AjouterChamp(presta)
            ' The fourth field is "N" when actenouveaune is set, which takes precedence over "E"
            ' for acteexoneranthorsfact; it is empty when neither is set.
            If Strfse.facfse.ident.actenouveaune = True Then
                mdetailCCAM.gsvmotcle.AjouterChamp("N")
            Else
                If Strfse.facfse.ident.acteexoneranthorsfact = True Then
                    mdetailCCAM.gsvmotcle.AjouterChamp("E")
                Else
                    mdetailCCAM.gsvmotcle.AjouterChamp("")
                End If
            End If
            idiag = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
        End If

        If prestaCCAM = True Then
            mdetailCCAM.gsvmotcle.SupprimerChamps()
            ' Amounts are sent in hundredths as whole numbers, and Format rounds, so 23.456
            ' becomes 2345.6 and then "2346".
            mdetailCCAM.gsvmotcle.TypeDeGroupe = 3421
            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(ligneacte, "###0"))
            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(baseremb * 100, "######0"))
            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(baserembhorsforfait * 100, "######0"))
            mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(baserembthAMO * 100, "######0"))
            idiag = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
        End If


        ' The result blocks are read only when the rule returns 0; any other diagnostic leaves the
        ' function returning False.
        idiag = Fisisv32.FISISV_SRT_AppliquerRegle("C-ExoActe")
        Fisisv32.TrapSSVError(idiag, 0)
        If idiag = 0 Then
            'action apr?s lecture
            idiag = Fisisv32.FISISV_RecupStruct(0, ibuf.Value, 10000)
            mdetailCCAM.gsvmotcle.Buffer = ibuf.Value
            Select Case mdetailCCAM.gsvmotcle.TypeDeGroupe
                Case 3431
                    If mdetailCCAM.gsvmotcle.Champ(1) <> "" Then
                        ' CType throws if the returned field is not numeric or is outside the
                        ' Short range.
                        otaux = CType(mdetailCCAM.gsvmotcle.Champ(1), Short)
                        ojust = mdetailCCAM.gsvmotcle.Champ(2)
                        TC2TC3 = True
                    End If
            End Select

            ' Block 1 carries the 3441 exemption flag, which is stored on prest(ligneacte), so
            ' ligneacte must be a valid index into that array.
            idiag = Fisisv32.FISISV_RecupStruct(1, ibuf.Value, 10000)
            mdetailCCAM.gsvmotcle.Buffer = ibuf.Value
            Select Case mdetailCCAM.gsvmotcle.TypeDeGroupe
                Case 3441 'on met l'exoneration pour le patient au niveau de la ligne facturee
                    If mdetailCCAM.gsvmotcle.Champ(1) = "O" Then
                    End If
                    Strfse.facfse.prest(ligneacte).topexofacture = mdetailCCAM.gsvmotcle.Champ(1)
            End Select
            'exo facture donc doit deja etre dans le tableau de liste des tables des prestations facturees
        End If

    End Function


    ''' <summary>
    ''' Returns True when no CCAM prestation was sent, since there is nothing to check, or when the
    ''' rule returns 0. It returns False only when the rule fails.
    ''' </summary>
    Public Function TC4TC5(ByRef codeconvention As String) As Boolean

        Dim ibuf As New Compatibility.VB6.FixedLengthString(10000)
        'on commence la zone
        Dim idiag As Integer = Fisisv32.FISISV_SRT_CommencerZoneEntree
        Fisisv32.TrapSSVError(idiag)


        'avec la convention et lex?cutant
        mdetailCCAM.gsvmotcle.SupprimerChamps()
        mdetailCCAM.gsvmotcle.TypeDeGroupe = 3400
        mdetailCCAM.gsvmotcle.AjouterChamp(codeconvention)
        mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(vbCartecps.CaisseExecutant, "##0"))
        idiag = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
        Fisisv32.TrapSSVError(idiag)

        ' icpt counts the CCAM prestations sent and drives how many result blocks are read back.
        Dim icpt As Integer = 0
        Dim icptcatccam3431 As Integer = 0
        Dim icptcat3421 As Integer = 0
        Dim icptcat3431 As Integer = 0
        Dim igl As Integer = 0

        ' Scans saisiefse from index 0 until a line has an empty datesaisie or the index passes
        ' 201.
        While saisiefse(igl).datesaisie <> ""
            If saisiefse(igl).prestasaisie <> "" And saisiefse(igl).datesaisie <> "" Then

                Dim ilp As Integer = 0
                Do
                    ' Groups are sent only when both benec and situec are positive; otherwise the
                    ' inner loop runs through all 202 slots without sending anything.
                    If structures_publiques_cartevitale.benec > 0 And structures_publiques_cps.situec > 0 Then
                        ' A prestfac value of 0 ends that line's list, and non-zero values index
                        ' facfse.prest.
                        If saisiefse(igl).prestfac(ilp) = 0 Then
                            Exit Do
                        Else
                            ' Each CCAM prestation sends four groups in order (3450, 3421, 3431,
                            ' 3441), all keyed by its index padded to four digits, so 7 becomes
                            ' "0007".
                            If facfse.prest(saisiefse(igl).prestfac(ilp)).prestaCCAM = True Then
                                'Cat 3450 Pr?stations CCAM Si sy.Avec domp (TC20/c4)
                                icpt = icpt + 1
                                mdetailCCAM.gsvmotcle.SupprimerChamps()
                                mdetailCCAM.gsvmotcle.TypeDeGroupe = 3450
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(igl).prestfac(ilp), "0000"))
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(CDate(saisiefse(igl).datesaisie), "yyyymmdd0000"))
                                mdetailCCAM.gsvmotcle.AjouterChamp(facfse.prest(saisiefse(igl).prestfac(ilp)).presta_Renamed)
                                idiag = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)
                                'Voir 3431
                                'Cat 3421 Pr?stations CCAM Si sy.Avec domp (TC20/c4) si exo or domp ?
                                icptcat3421 = icptcat3421 + 1
                                mdetailCCAM.gsvmotcle.SupprimerChamps()
                                mdetailCCAM.gsvmotcle.TypeDeGroupe = 3421
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(igl).prestfac(ilp), "0000"))
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(igl).prestfac(ilp)).baseremb * 100, "######0"))
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(igl).prestfac(ilp)).baserembhorsforfait * 100, "######0"))
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(igl).prestfac(ilp)).baserembthAMO * 100, "######0"))
                                idiag = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)

                                '******************************************************************
                                mdetailCCAM.gsvmotcle.SupprimerChamps()
                                mdetailCCAM.gsvmotcle.TypeDeGroupe = 3431
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(igl).prestfac(ilp), "0000"))
                                ' For regime code 10, the rate is passed through enlevetauxCRPCEN
                                ' with the regroupement before sending, and ajoutetauxCRPCEN
                                ' reverses it on read-back.
                                If Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 10 Then
                                    mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(enlevetauxCRPCEN(facfse.prest(saisiefse(igl).prestfac(ilp)).tauxremb, Trim(facfse.prest(saisiefse(igl).prestfac(ilp)).regroupementCCAM)), "##0"))
                                Else
                                    mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(igl).prestfac(ilp)).tauxremb, "##0"))
                                End If
                                ' The justification code is formatted as a single digit.
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(facfse.prest(saisiefse(igl).prestfac(ilp)).codjustifCCAM, "0"))
                                idiag = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)

                                '
                                'Cat 3441 D?tail Cat 3431 de demande de paiement :
                                'Exoneration du patient
                                mdetailCCAM.gsvmotcle.SupprimerChamps()
                                mdetailCCAM.gsvmotcle.TypeDeGroupe = 3441
                                mdetailCCAM.gsvmotcle.AjouterChamp(VB6.Format(saisiefse(igl).prestfac(ilp), "0000"))

                                ' The exemption flag defaults to "N" when topexofacture is blank
                                ' after videsichrz and Trim.
                                If Trim(accesbd32.videsichrz(facfse.prest(saisiefse(igl).prestfac(ilp)).topexofacture)) = "" Then
                                    mdetailCCAM.gsvmotcle.AjouterChamp("N")
                                Else
                                    mdetailCCAM.gsvmotcle.AjouterChamp(Trim(accesbd32.videsichrz(facfse.prest(saisiefse(igl).prestfac(ilp)).topexofacture)))
                                End If

                                idiag = Fisisv32.FISISV_SRT_CompleterZoneEntree(mdetailCCAM.gsvmotcle.Buffer, mdetailCCAM.gsvmotcle.Taillebuffer)

                            End If
                        End If
                    End If
                    ilp = ilp + 1
                Loop While ilp <= 201
            End If

            igl = igl + 1
            If igl > 201 Then
                Exit While
            End If
        End While


        ' The rule is applied only when at least one CCAM prestation was sent, which avoids
        ' running it on a zone holding only the header.
        If icpt > 0 Then
            idiag = Fisisv32.FISISV_SRT_AppliquerRegle("C-exofacture")
            Fisisv32.TrapSSVError(idiag, 0)
            If idiag = 0 Then
                'la lecture doit se faire par bloc..0 puis 1 etc..
                For igl = 1 To icpt + icptcatccam3431 + icptcat3431 + 1
                    idiag = Fisisv32.FISISV_RecupStruct(igl - 1, ibuf.Value, 10000)
                    mdetailCCAM.gsvmotcle.Buffer = ibuf.Value
                    Select Case mdetailCCAM.gsvmotcle.TypeDeGroupe

                        Case 3431
                            ' Champ(0) gives the prestation index. The justification code and rate
                            ' are overwritten only when donneeforcee(0) is False for that
                            ' prestation.
                            If facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).donneeforcee(0) = False Then
                                facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).codjustifCCAM = mdetailCCAM.gsvmotcle.Champ(2)
                                facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).tauxremb = mdetailCCAM.gsvmotcle.Champ(1)
                                If Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 10 Then
                                    facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).tauxremb = ajoutetauxCRPCEN(facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).tauxremb, Trim(facfse.prest(Val(mdetailCCAM.gsvmotcle.Champ(0))).regroupementCCAM))
                                End If
                            End If
                        ' The 3461 and 3531 groups, and any other group types, leave facfse
                        ' unchanged.
                        Case 3461
                            Select Case mdetailCCAM.gsvmotcle.Champ(0)
                                Case "1", "2", "3", "4"
                            End Select
                        Case 3531
                        Case Else
                    End Select
                Next
                ' Success is reported once every block has been read, whatever group types came
                ' back.
                TC4TC5 = True
            Else
                TC4TC5 = False
            End If
        Else
            TC4TC5 = True
        End If

    End Function


End Module
