' Computes the travel or kilometre reimbursement for an act, writes the amount into a ByRef output
' argument and returns a status code. rembkilom1 routes by professional type to rembkilomPRES or
' rembkilomAUX, which route again by specialty or travel code to the workers traitF1 to traitF4.
' The workers look up one PRIXDEP price-grid row by specialty, convention, tariff zone and a
' validity window containing the act date, and pay the lower of the grid amount and the claimed
' amount. Status 1 means an amount was set and negative values flag a missing grid row or
' unsupported input. Option Compare Text makes every string Case label match regardless of letter
' case.
Option Compare Text
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Module Rembkilo
    Public Resultat As Short
    ''' <summary>
    ''' Shared by traitF1 to traitF3; each call opens it and sets it back to Nothing, so no caller
    ''' can read it after a call returns.
    ''' </summary>
    Public snapdepla As DAO.Recordset
    ''' <summary>
    ''' Used only by traitF4, with the same open-and-release pattern within one call.
    ''' </summary>
    Public snapikm As DAO.Recordset
    ''' <summary>
    ''' Formats numbers with the invariant culture so SQL always gets a dot decimal separator, e.g.
    ''' 2.5 rather than 2,5 on a French locale; CDbl throws on non-numeric input.
    ''' </summary>
    Private Function NombreSql(ByVal valeur As Object) As String
        Return CDbl(valeur).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' The amount comes back through rembkm1, and codeplace1 is the travel code the callees switch
    ''' on. Types other than R or A return -2 and leave rembkm1 untouched.
    ''' </summary>
    Function rembkilom1(ByRef datekm1 As Object, ByRef typeprofs As Object, ByRef convent1 As Object, ByRef speciaps1 As Object, ByRef codeplace1 As Object, ByRef zonetarif1 As Object, ByRef typindemkm1 As Object, _
                                  ByRef nbrkm1 As Object, ByRef montdeplace1 As Object, ByRef rembkm1 As Object, ByRef denombr1 As Object) As Short
        '((TYPEPROFS$ = "R" AND IDEXPLNO% <> 2330) OR ((TYPEPROFS$ = "A" OR TYPEPROFS$ = "S") And IDEXPLNO% = 2330))
        Select Case typeprofs
            Case "R" 'NO2330, IF, IFO(y compris les ex-PP), IFN
                rembkilom1 = rembkilomPRES(datekm1,  convent1, speciaps1, codeplace1, zonetarif1, typindemkm1, nbrkm1, montdeplace1, rembkm1, denombr1)
            Case "A"  '2330 aux, IFA, IK(aux), ...
                rembkilom1 = rembkilomAUX(datekm1,  convent1, speciaps1, codeplace1, zonetarif1, typindemkm1, nbrkm1, montdeplace1, rembkm1, denombr1)
            Case Else
                rembkilom1 = -2
        End Select
    End Function
    Function rembkilomAUX(ByRef datekmAux As Object, ByRef conventaux As Object, ByRef specialaux As Object, ByRef typrestaux As Object, ByRef zonetarifaux As Object, ByRef typindemkmAUX As Object, ByRef nbrkmAUX As Object, _
                  ByRef montindemAUX As Object, ByRef rembkmAUX As Object, ByRef denombr As Object) As Short
        Select Case typrestaux
            Case "IFA"
                ' The quantity is the kilometre count multiplied by denombr, so the grid amount
                ' scales with both.
                rembkilomAUX = traitF3(datekmAux,  conventaux, specialaux, zonetarifaux, montindemAUX, rembkmAUX, nbrkmAUX * denombr)
            Case "IFN", "IFO", "IFP", "IFR", "IFS"
                ' Flat rate of 4 per unit with no grid lookup and no cap by the claim, e.g. 3 km
                ' with denombr 2 gives 24.
                rembkmAUX = 4 * nbrkmAUX * denombr
                rembkilomAUX = 1
            Case "IK", "IKM", "IKS"
                rembkilomAUX = traitF4(datekmAux,  conventaux, specialaux, zonetarifaux, typindemkmAUX, nbrkmAUX * denombr, montindemAUX, rembkmAUX)
            ' Other codes set nothing, so rembkmAUX keeps its incoming value and the function
            ' returns 0, the Short default.
            Case Else
                'provisoire
        End Select
    End Function

    Function rembkilomPRES(ByRef datekm As Object, ByRef codconvent As Object, ByRef specialps As Object, ByRef codedeplace As Object, ByRef zontarif As Object, ByRef typindemkm As Object, ByRef nbrkm As Object, _
                           ByRef montdeplace As Object, ByRef rembkm As Object, ByRef denombr As Object) As Short
        ' Specialty 21 accepts IFA, IF and the IK codes; 19 and 36 accept IF and IK codes; all
        ' others accept ID and IK codes. Any other travel code returns -18.
        Select Case specialps
            Case 21
                '(IDEXPLNO% <> 2330 AND SPECIAPS$ = "21")
                Select Case codedeplace
                    Case "IFA"
                        ' Unlike the auxiliary path, the kilometre count goes in as the quantity
                        ' without multiplying by denombr.
                        rembkilomPRES = traitF3(datekm, codconvent, specialps, zontarif, montdeplace, rembkm, nbrkm)
                    Case "IF"
                        rembkilomPRES = traitF2(datekm, codconvent, specialps, zontarif, montdeplace, rembkm)
                    Case "IK", "IKM", "IKS"
                        rembkilomPRES = traitF4(datekm, codconvent, specialps, zontarif, typindemkm, nbrkm, montdeplace, rembkm)
                    Case Else
                        rembkilomPRES = -18
                End Select
            Case 19, 36
                Select Case codedeplace
                    Case "IF"
                        rembkilomPRES = traitF2(datekm, codconvent, specialps, zontarif, montdeplace, rembkm)
                    Case "IK", "IKM", "IKS"
                        rembkilomPRES = traitF4(datekm, codconvent, specialps, zontarif, typindemkm, nbrkm, montdeplace, rembkm)
                    Case Else
                        rembkilomPRES = -18
                End Select
            Case Else
                Select Case codedeplace
                    Case "ID"
                        rembkilomPRES = traitF1(datekm, codconvent, specialps, zontarif, montdeplace, rembkm)
                    Case "IK", "IKM", "IKS"
                        rembkilomPRES = traitF4(datekm, codconvent, specialps, zontarif, typindemkm, nbrkm, montdeplace, rembkm)
                    Case Else
                        rembkilomPRES = -18
                End Select

        End Select
    End Function
    Function traitF1(ByRef datekmF1, ByRef conventF1, ByRef speciaF1, ByRef zontarifF1, ByRef montdeplace1, ByRef rembdeplace1)
        Dim LigneGrille As String
        ' Only conventions 1 to 3 read the grid. Convention 0 pays nothing but succeeds, and any
        ' other value fails with -17.
        Select Case conventF1
            Case 1, 2, 3
                'gri 
                LigneGrille = " select * from PRIXdep" & posteuro & " where specia= " & NombreSql(speciaF1) & " AND convention = " & NombreSql(conventF1) & " AND zonetarif = " & NombreSql(zontarifF1) & "  and debutvalid <= #" & VB6.Format(datekmF1, "mm/dd/yyyy") & "# and finvalid >= #" & VB6.Format(datekmF1, "mm/dd/yyyy") & "#"
                snapdepla = bdd.OpenRecordset(LigneGrille, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                ' EOF and BOF both true means the query matched no grid row.
                If Not (snapdepla.EOF And snapdepla.BOF) Then
                    snapdepla.MoveFirst()
                    ' The payout is the lower of indemid and the claim, e.g. grid 10 and claim 12
                    ' pay 10, while a claim of 8 pays 8. Val reads the leading number from each
                    ' value.
                    If Val(snapdepla.Fields("indemid").Value) < Val(montdeplace1) Then
                        'traitement particulier
                        rembdeplace1 = snapdepla.Fields("indemid").Value
                        traitF1 = CShort(1)
                    Else
                        rembdeplace1 = montdeplace1
                        traitF1 = CShort(1)
                    End If
                Else
                    ' A missing grid row zeroes the amount and returns -18.
                    rembdeplace1 = 0
                    traitF1 = CShort(-18) 'prix non trouve
                End If
                snapdepla.Close()
                snapdepla = Nothing
            Case 0
                'b1
                rembdeplace1 = 0
                traitF1 = CShort(1)
            Case Else 'c1
                'autre, mois de 1 ou plus de 3
                'provisoire
                rembdeplace1 = 0
                traitF1 = CShort(-17) 'fautif
        End Select

    End Function
    Function traitF2(ByRef datekmF2, ByRef conventF2, ByRef speciaF2, ByRef zontarifF2, ByRef montdeplace2, ByRef rembdeplace2)
        'IF
        Dim LigneGrille As String
        ' Preset to -17, so a missing grid row returns -17 here rather than -18 as in traitF1 and
        ' traitF3, and rembdeplace2 keeps its incoming value.
        traitF2 = CShort(-17)  'pour erreur dans le programme
        LigneGrille = ""
        Select Case conventF2
            Case 1, 2, 3
                'gri 
                LigneGrille = " select * from PRIXDEP" & posteuro & " where specia = " & NombreSql(speciaF2) & " AND convention = " & NombreSql(conventF2) & " AND zonetarif = " & NombreSql(zontarifF2) & " and debutvalid <= #" & VB6.Format(datekmF2, "mm/dd/yyyy") & "# and finvalid >= #" & VB6.Format(datekmF2, "mm/dd/yyyy") & "#"
                snapdepla = bdd.OpenRecordset(LigneGrille, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If Not (snapdepla.EOF And snapdepla.BOF) Then
                    ' Only a claim strictly below indemif is kept, so equal values pay the grid
                    ' amount, e.g. claim 8 against grid 10 pays 8.
                    snapdepla.MoveFirst()
                    'traitement particulier
                    If Val(montdeplace2) < Val(snapdepla.Fields("indemif").Value) Then
                        'montant dep, moins que frais dep.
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
                Else
                    'traitF2 deja = -17, recordset vid
                End If
            Case 0
                'b1
                rembdeplace2 = 0
                traitF2 = CShort(1)
            Case Else 'c1
                'autre, mois de 1 ou plus de 3
                'provisoire
                traitF2 = CShort(-17)
        End Select

    End Function
    ''' <summary>
    ''' There is no convention switch here; every convention value goes straight into the query.
    ''' </summary>
    Function traitF3(ByRef datekmF3, ByRef conventF3, ByRef speciaF3, ByRef zontarifF3, ByRef montdeplace3, ByRef rembdeplace3, ByRef quantite3)
        Dim LigneGrille As String
        'b3,b2
        LigneGrille = " select * from PRIXDEP" & posteuro & " where specia =" & NombreSql(speciaF3) & " AND convention = " & NombreSql(conventF3) & " AND zonetarif = " & NombreSql(zontarifF3) & " and debutvalid <= #" & VB6.Format(datekmF3, "mm/dd/yyyy") & "# and finvalid >= #" & VB6.Format(datekmF3, "mm/dd/yyyy") & "#"
        snapdepla = bdd.OpenRecordset(LigneGrille, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (snapdepla.EOF And snapdepla.BOF) Then
            snapdepla.MoveFirst()
            ' The cap is indemifa times the quantity, rounded through arrondi1, e.g. 2.5 × 3 =
            ' 7.5, so a claim of 9 pays 7.5. The raw claim is compared without Val.
            If montdeplace3 < arrondi1(snapdepla.Fields("indemifa").Value * quantite3) Then
                'montant dep, moins que frais dep.
                rembdeplace3 = montdeplace3
                traitF3 = CShort(1)
            Else
                rembdeplace3 = arrondi1(snapdepla.Fields("indemifa").Value * quantite3)
                traitF3 = CShort(1)
            End If
        Else
            'recordset vid, pas de ligne dans la grille 
            traitF3 = CShort(-18)
        End If
        ' Closing after the If runs for both the found and the missing-row branches.
        snapdepla.Close()
        snapdepla = Nothing

    End Function
    ''' <summary>
    ''' The declared return is Object, so callers receive a boxed Short; 1 means rembkm4 was set.
    ''' </summary>
    Function traitF4(ByRef datekmF4, ByRef conventF4, ByRef speciapsF4, ByRef zontarifF4, ByRef typindemkm4, ByRef nbrkm4, ByRef montindemF4, ByRef rembkm4) As Object
        ' frais reels km parcourus 4 cas
        Dim tauxikm As Double = 0, montikm As Double = 0, LigneGrille As String
        LigneGrille = " select * from PRIXDEP" & posteuro & " where specia =" & NombreSql(speciapsF4) & " AND zonetarif =" & NombreSql(zontarifF4) & " and convention = " & NombreSql(conventF4) & " and debutvalid <= #" & VB6.Format(datekmF4, "mm/dd/yyyy") & "# and finvalid >= #" & VB6.Format(datekmF4, "mm/dd/yyyy") & "#"
        snapikm = bdd.OpenRecordset(LigneGrille, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (snapikm.EOF And snapikm.BOF) Then
            snapikm.MoveFirst()
            ' The kilometre type selects the rate column, prixik, prixikm or prixiks, and the
            ' match ignores case. An unknown type releases the recordset and returns -18.
            Select Case typindemkm4
                'traitement particulier
                Case "IK"
                    tauxikm = snapikm.Fields("prixik").Value
                Case "IKM"
                    tauxikm = snapikm.Fields("prixikm").Value
                Case "IKS"
                    tauxikm = snapikm.Fields("prixiks").Value
                Case Else
                    'erreur
                    snapikm.Close()
                    snapikm = Nothing
                    Return CShort(-18)
            End Select

        Else
            snapikm.Close()
            snapikm = Nothing
            Return CShort(-18) 'vide
        End If
        ' The recordset is released before the arithmetic because only the rate is needed from it.
        snapikm.Close()
        snapikm = Nothing
        ' Double arithmetic rounded through arrondi1. Example: rate 0.35 × 20 km = 7.00; with a claim of 6
        ' the payout is 6.
        montikm = arrondi1(tauxikm * nbrkm4)
        ' When the computed amount equals the claim, both branches pay the same value.
        If montikm < montindemF4 Then
            rembkm4 = montikm
            traitF4 = CShort(1)
        Else
            rembkm4 = montindemF4
            traitF4 = CShort(1)
        End If
    End Function
End Module
