' Computes a capped reimbursement amount and returns a status code. rembkilom1 routes on typeprofs
' to rembkilomPRES or rembkilomAUX, which pick one of traitF1 to traitF4 from the travel code in
' codeplace1. Each traitF function reads the PRIXDEP row valid on the given date for the specia,
' convention and zonetarif values. It writes the lesser of the charged amount and the tariff into
' its ByRef output and returns 1, or a negative code when the convention or tariff is not handled.
' traitF1 to traitF3 share the module-level recordset snapdepla, and every numeric filter in the
' queries passes through valsql.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module Rembkilo
    Public Resultat As Short
    ''' <summary>
    ''' traitF1, traitF2 and traitF3 each open a new snapshot into this shared field, so one lookup
    ''' must finish before another of them starts.
    ''' </summary>
    Public snapdepla As DAO.Recordset
    ''' <summary>
    ''' Only traitF4 uses this field, so an IK lookup never replaces the recordset held in
    ''' snapdepla.
    ''' </summary>
    Public snapikm As DAO.Recordset

    Public Function rembkilom1(ByRef datekm1, ByRef typeprofs, ByRef convent1,
                                ByRef speciaps1, ByRef codeplace1, ByRef zonetarif1,
                                ByRef typindemkm1, ByRef nbrkm1, ByRef montdeplace1,
                                ByRef rembkm1, ByRef denombr1) As Short

        rembkilom1 = 0
        ' Results are 1 on success, 0 when the AUX path gets an unknown travel code, -2 for a
        ' typeprofs other than "R" or "A", and -17 or -18 from the lookups; codeplace1 becomes the
        ' travel-code argument of both callees.
        Select Case typeprofs
            Case "R"
                rembkilom1 = rembkilomPRES(datekm1, convent1, speciaps1, codeplace1, zonetarif1, typindemkm1, nbrkm1, montdeplace1, rembkm1, denombr1)
            Case "A"
                rembkilom1 = rembkilomAUX(datekm1, convent1, speciaps1, codeplace1, zonetarif1, typindemkm1, nbrkm1, montdeplace1, rembkm1, denombr1)
            Case Else
                rembkilom1 = -2
        End Select

    End Function

    ''' <summary>
    ''' Every distance is multiplied by denombr before use here. An unknown travel code returns 0
    ''' rather than the -18 used by rembkilomPRES.
    ''' </summary>
    Public Function rembkilomAUX(ByRef datekmAux, ByRef conventaux, ByRef specialaux, ByRef typrestaux, ByRef zonetarifaux, ByRef typindemkmAUX, ByRef nbrkmAUX, ByRef montindemAUX, ByRef rembkmAUX, ByRef denombr) As Short
        Select Case typrestaux
            Case "IFA"
                rembkilomAUX = CShort(traitF3(datekmAux, conventaux, specialaux, zonetarifaux, montindemAUX, rembkmAUX, nbrkmAUX * denombr))
            Case "IFN", "IFO", "IFP", "IFR", "IFS"
                ' Flat rate of 4 per km per denombr, with no table lookup and no cap by the
                ' charged amount. Example: nbrkmAUX 3 and denombr 2 give 24.
                rembkmAUX = 4 * nbrkmAUX * denombr
                rembkilomAUX = 1
            Case "IK", "IKM", "IKS"
                ' The price column is chosen from typindemkmAUX, not from typrestaux, so the two
                ' codes are read separately.
                rembkilomAUX = CShort(traitF4(datekmAux, conventaux, specialaux, zonetarifaux, typindemkmAUX, nbrkmAUX * denombr, montindemAUX, rembkmAUX))
            Case Else
                rembkilomAUX = 0
        End Select
    End Function

    Public Function rembkilomPRES(ByRef datekm, ByRef codconvent, ByRef specialps, ByRef codedeplace, ByRef zontarif, ByRef typindemkm, ByRef nbrkm, ByRef montdeplace, ByRef rembkm, ByRef denombr) As Short

        ' Specia 21 accepts IFA, IF and IK codes, 19 and 36 accept IF and IK codes, and every
        ' other value accepts ID and IK codes; anything else returns -18. denombr is ignored on
        ' this path, so IFA uses nbrkm unscaled.
        Select Case specialps
            Case 21
                Select Case codedeplace
                    Case "IFA"
                        rembkilomPRES = CShort(traitF3(datekm, codconvent, specialps, zontarif, montdeplace, rembkm, nbrkm))
                    Case "IF"
                        rembkilomPRES = CShort(traitF2(datekm, codconvent, specialps, zontarif, montdeplace, rembkm))
                    Case "IK", "IKM", "IKS"
                        rembkilomPRES = CShort(traitF4(datekm, codconvent, specialps, zontarif, typindemkm, nbrkm, montdeplace, rembkm))
                    Case Else
                        rembkilomPRES = -18
                End Select

            Case 19, 36
                Select Case codedeplace
                    Case "IF"
                        rembkilomPRES = CShort(traitF2(datekm, codconvent, specialps, zontarif, montdeplace, rembkm))
                    Case "IK", "IKM", "IKS"
                        rembkilomPRES = CShort(traitF4(datekm, codconvent, specialps, zontarif, typindemkm, nbrkm, montdeplace, rembkm))
                    Case Else
                        rembkilomPRES = -18
                End Select

            Case Else

                Select Case codedeplace
                    Case "ID"
                        rembkilomPRES = CShort(traitF1(datekm, codconvent, specialps, zontarif, montdeplace, rembkm))

                    Case "IK", "IKM", "IKS"
                        rembkilomPRES = CShort(traitF4(datekm, codconvent, specialps, zontarif, typindemkm, nbrkm, montdeplace, rembkm))

                    Case Else
                        rembkilomPRES = -18
                End Select

        End Select

    End Function

    Public Function traitF1(ByRef datekmF1, ByRef conventF1, ByRef speciaF1, ByRef zontarifF1,
                            ByRef montdeplace1, ByRef rembdeplace1) As Object
        'remboursement reduit
        Dim requete As String

        ' Convention 0 pays nothing but still counts as success, while values outside 0 to 3
        ' return -17 without querying.
        Select Case conventF1
            Case 1, 2, 3
                ' Jet reads dates between # signs month first, hence the mm/dd/yyyy format
                ' whatever the locale; declare32.posteuro completes the table name.
                requete = " select * from PRIXdep" & declare32.posteuro & " where specia= " & valsql(speciaF1) _
                    & " AND convention = " & valsql(conventF1) & " AND zonetarif = " & valsql(zontarifF1) _
                    & "  and debutvalid <= #" & VB6.Format(datekmF1, "mm/dd/yyyy") & "# and finvalid >= #" & VB6.Format(datekmF1, "mm/dd/yyyy") & "#"


                snapdepla = accesbd32.bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                ' EOF and BOF both true means no row matched. Only the first matching row is used.
                If Not (snapdepla.EOF And snapdepla.BOF) Then
                    snapdepla.MoveFirst()
                    ' Val on both sides makes text fields compare as numbers. Example: indemid 15
                    ' and charged 20 pays 15, charged 10 pays 10, and a tie pays the charged
                    ' amount.
                    If Val(snapdepla.Fields("indemid").Value) < Val(montdeplace1) Then
                        rembdeplace1 = snapdepla.Fields("indemid").Value
                        traitF1 = CShort(1)
                    Else
                        rembdeplace1 = montdeplace1
                        traitF1 = CShort(1)
                    End If
                Else
                    rembdeplace1 = 0
                    traitF1 = CShort(-18)
                End If
                snapdepla.Close()

            Case 0 '(1ere annee de debutant)
                rembdeplace1 = 0
                traitF1 = CShort(1)
            Case Else

                rembdeplace1 = 0
                traitF1 = CShort(-17)
        End Select


    End Function

    Public Function traitF2(ByRef datekmF2, ByRef conventF2, ByRef speciaF2, ByRef zontarifF2,
                                ByRef montdeplace2, ByRef rembdeplace2) As Object
        'remboursement IF
        Dim requete As String

        ' Because of this default, a missing tariff row for conventions 1 to 3 returns -17 rather
        ' than -18 and leaves rembdeplace2 as passed in.
        traitF2 = CShort(-17)
        requete = ""

        Select Case conventF2
            Case 1, 2, 3
                requete = " select * from PRIXDEP" & declare32.posteuro & " where specia = " & valsql(speciaF2) _
                    & " AND convention = " & valsql(conventF2) & " AND zonetarif = " & valsql(zontarifF2) _
                        & " and debutvalid <= #" & VB6.Format(datekmF2, "mm/dd/yyyy") _
                        & "# and finvalid >= #" & VB6.Format(datekmF2, "mm/dd/yyyy") & "#"

                snapdepla = accesbd32.bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                If Not (snapdepla.EOF And snapdepla.BOF) Then
                    snapdepla.MoveFirst()
                    ' Example: indemif 30 with charged 25 pays 25, and charged 40 pays 30.
                    If Val(montdeplace2) < Val(snapdepla.Fields("indemif").Value) Then
                        rembdeplace2 = montdeplace2
                        traitF2 = CShort(1)
                        snapdepla.Close()
                        snapdepla = Nothing
                    Else
                        rembdeplace2 = snapdepla.Fields("indemif").Value
                        traitF2 = CShort(1)
                        snapdepla.Close()
                        snapdepla = Nothing
                    End If
                End If

            Case 0 '(1ere annee de debutant)
                rembdeplace2 = 0
                traitF2 = CShort(1)
            Case Else
                traitF2 = CShort(-17)
        End Select

    End Function

    Public Function traitF3(ByRef datekmF3, ByRef conventF3, ByRef speciaF3, ByRef zontarifF3, ByRef montdeplace3, ByRef rembdeplace3,
                            ByRef quantite3) As Object
        'remboursement IFA

        Dim requete As String

        ' With no convention switch, convention 0 also queries the table.
        requete = " select * from PRIXDEP" & declare32.posteuro & " where specia =" & valsql(speciaF3) _
            & " AND convention = " & valsql(conventF3) & " AND zonetarif = " & valsql(zontarifF3) _
            & " and debutvalid <= #" & VB6.Format(datekmF3, "mm/dd/yyyy") _
            & "# and finvalid >= #" & VB6.Format(datekmF3, "mm/dd/yyyy") & "#"

        snapdepla = accesbd32.bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (snapdepla.EOF And snapdepla.BOF) Then
            snapdepla.MoveFirst()

            ' quantite3 scales the per-unit indemifa before rounding by donfds.arrondi1. Example:
            ' indemifa 2.5 and quantite3 4 give 10, so charged 12 pays 10. Unlike traitF1 and
            ' traitF2, the comparison is not wrapped in Val.
            If montdeplace3 < donfds.arrondi1(snapdepla.Fields("indemifa").Value * quantite3) Then
                rembdeplace3 = montdeplace3
                traitF3 = CShort(1)
            Else
                rembdeplace3 = donfds.arrondi1(snapdepla.Fields("indemifa").Value * quantite3)
                traitF3 = CShort(1)
            End If

        Else
            ' rembdeplace3 keeps its incoming value.
            traitF3 = CShort(-18) '- tarif non defini
        End If
        snapdepla.Close()

    End Function

    Public Function traitF4(ByRef datekmF4, ByRef conventF4, ByRef speciapsF4, ByRef zontarifF4, ByRef typindemkm4,
                            ByRef nbrkm4, ByRef montindemF4, ByRef rembkm4) As Object
        'remboursement IK
        Dim montkmT As Double = 0
        Dim rembkmT As Double = 0
        Dim requete As String

        requete = " select * from PRIXDEP" & declare32.posteuro & " where specia =" & valsql(speciapsF4) & " AND zonetarif =" & valsql(zontarifF4) _
            & " and convention = " & valsql(conventF4) _
            & " and debutvalid <= #" & VB6.Format(datekmF4, "mm/dd/yyyy") _
            & "# and finvalid >= #" & VB6.Format(datekmF4, "mm/dd/yyyy") & "#"


        snapikm = accesbd32.bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (snapikm.EOF And snapikm.BOF) Then
            snapikm.MoveFirst()

            ' typindemkm4 selects the price column. An unknown type returns -18 even when a tariff
            ' row exists.
            Select Case typindemkm4

                Case "IK"
                    montkmT = snapikm.Fields("prixik").Value

                Case "IKM"
                    montkmT = snapikm.Fields("prixikm").Value

                Case "IKS"
                    montkmT = snapikm.Fields("prixiks").Value

                Case Else

                    traitF4 = CShort(-18) '- tarif non defini
                    snapikm.Close()
                    Exit Function
            End Select
        Else
            traitF4 = CShort(-18) '- tarif non defini
            snapikm.Close()
            Exit Function
        End If
        snapikm.Close()

        ' Rounded to cents by donfds.arrondi1. Example: prixik 0.50 and 20 km give 10.00; charged
        ' 12 pays 10.00, charged 8 pays 8. A tie pays the charged amount.
        rembkmT = donfds.arrondi1(montkmT * nbrkm4)
        If rembkmT < montindemF4 Then
            rembkm4 = rembkmT

            traitF4 = CShort(1)
        Else
            rembkm4 = montindemF4
            traitF4 = CShort(1)
        End If

    End Function

    ''' <summary>
    ''' Turns a filter value into a numeric SQL literal. Nothing and DBNull become "0".
    ''' </summary>
    Private Function valsql(ByVal valeur As Object) As String
        If valeur Is Nothing OrElse IsDBNull(valeur) Then Return "0"
        ' Val keeps the leading number and gives 0 for text such as "IFA". Str writes a period
        ' decimal and a leading space for non-negative values, which Trim drops; example " 21 "
        ' becomes "21".
        Return Trim(Str(Val(valeur)))
    End Function

End Module
