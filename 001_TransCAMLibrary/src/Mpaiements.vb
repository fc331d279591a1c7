''' <summary>
''' Stores an invoice's acts and payment lines into the DAO tables actes and paiements, and converts
''' amounts between francs and euros. enregactes and enregpaiement both read shared state (facfse
''' with indicefse, saisiefse, ereglement, identtableprat, identpatient, devisetarif) that must be
''' filled in before they are called. Both reuse the one module recordset dnr, closing and reopening
''' it for each query. enregpaiement picks each new identpaiement by probing upward from the table's
''' maximum, and gives up after five taken ids in all.
''' </summary>
Public Module mpaiements
    ''' <summary>
    ''' dnr is shared by both writers; each OpenRecordset replaces it, so a caller's reference to an
    ''' earlier recordset is no longer this one.
    ''' </summary>
    Public dnr As DAO.Recordset, bqmed As DAO.Recordset
    ''' <summary>
    ''' Francs per euro; eurofranc multiplies by it and franceuro divides by it.
    ''' </summary>
    Public Const tauxeuro As Double = 6.55957
    ''' <summary>
    ''' Payment set for one invoice: pai holds the lines and nbpai the count in use; enregpaiement
    ''' reads pai(1) to pai(nbpai), so slot 0 is not written out.
    ''' </summary>
    Public Structure reglements
        Public nbpai As Short
        Public mttpamo As Single 'reglement partie AMO
        Public mttpcomp As Single 'reglement partie AMC
        Public mttpcomp2 As Single 'reglement partie AMC 2
        <VBFixedArray(10)> Public pai() As enrpaiement 'Déclaration du tableau des paiements
        Public Sub Initialize()
            ' A structure cannot allocate its fixed array itself, so Initialize must run before
            ' pai is touched; ReDim pai(10) gives indices 0 to 10, which allows at most 10 lines
            ' from index 1.
            ReDim pai(10)
        End Sub
    End Structure

    ''' <summary>
    ''' One payment line; typetp nonzero makes enregpaiement store it as third-party, otherwise
    ''' modereg and codbanq decide the bank field.
    ''' </summary>
    Public Structure enrpaiement
        Public typetp As Integer 'Code du tiers payant 0 si pas de TP
        Public modereg As Integer 'Code du mode de reglement
        Public codbanq As String 'Code Banque
        Public montantpaye As Single 'Montant de la partie facture
        Public payeur As String    'Nom du payeur
        Public monnaie As String 'Monnaie du reglement F ou E
        Public hp As Short 'Hors parcours de soin
        Public datenc As String 'Date de réglement
    End Structure

    ''' <summary>
    ''' Converts an amount held in the payment currency into the tariff currency (0 is francs, 1 is
    ''' euros, as enregactes writes F for 0). Equal currencies return the amount unchanged; a tariff
    ''' of 1 means the amount is in francs, so it goes through franceuro. Any other value takes the
    ''' eurofranc branch.
    ''' </summary>
    Public Function conversiondevisetarif(ByRef montant As Double) As Double
        If devisetarif = devisepaiement Then
            conversiondevisetarif = montant
        Else
            If devisetarif = 1 Then
                conversiondevisetarif = franceuro(montant)
            Else
                conversiondevisetarif = eurofranc(montant)
            End If
        End If
    End Function

    ''' <summary>
    ''' Reverse direction of conversiondevisetarif: a tariff amount in francs (devisetarif 0) is
    ''' turned into euros for payment, otherwise euros into francs.
    ''' </summary>
    Public Function conversiondevisepaiement(ByRef montant As Double) As Double
        If devisetarif = devisepaiement Then
            conversiondevisepaiement = montant
        Else
            If devisetarif = 0 Then
                conversiondevisepaiement = franceuro(montant)
            Else
                conversiondevisepaiement = eurofranc(montant)
            End If
        End If
    End Function

    ''' <summary>
    ''' Parses the text with CDbl, which follows the current culture and throws on non-numeric
    ''' input, then passes the value through eurofranc, so the text is read as euros and the result
    ''' is in francs.
    ''' </summary>
    Public Function convfranceurotext(ByRef entree As String) As Double
        Dim val As Double
        val = CDbl(entree)
        convfranceurotext = eurofranc(val)
    End Function

    Public Function eurofranc(ByRef entree As Double) As Double
        ' arrondi1 is applied to the input and again to the product; for 10 the product before the
        ' outer call is 65.5957.
        eurofranc = arrondi1(arrondi1(entree) * tauxeuro)
    End Function

    Public Function franceuro(ByRef entree As Double) As Double
        ' Same pattern as eurofranc but divides, so an input of 65.5957 gives 10 before the outer
        ' arrondi1.
        franceuro = arrondi1(arrondi1(entree) / tauxeuro)
    End Function


    ''' <summary>
    ''' Writes one actes row per billed act of the current invoice, and only when the table holds no
    ''' row yet for that nofse, so a second call for the same invoice adds nothing.
    ''' </summary>
    Public Sub enregactes(nom_prenom_patient As String)
        ' Str puts a leading space before a positive number; Trim removes it before the number is
        ' joined into the SQL text.
        sqlstr = "select * from actes where nofse=" & Trim(Str(facfse.ident.nofse(indicefse))) & " order by nofse"
        dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' EOF and BOF both true means the query found no rows for this invoice.
        If dnr.EOF And dnr.BOF Then
            Dim i As Short = 0
            ' Walks the entered lines from index 0 and stops the whole routine at the first one
            ' with an empty prestasaisie; both loops run to 201 inclusive, so saisiefse and
            ' prestfac need at least 202 slots.
            Do
                If saisiefse(i).prestasaisie = "" Then Exit Sub
                Dim j As Short = 0
                Do
                    ' prestfac(j) is an index into facfse.prest; slots whose presta_Renamed is
                    ' empty are skipped, not written.
                    If facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed <> "" Then
                        dnr.AddNew()
                        dnr.Fields("nofse").Value = facfse.ident.nofse(indicefse)
                        dnr.Fields("DateFSE").Value = CDate(saisiefse(i).datesaisie)
                        dnr.Fields("IdPS").Value = identtableprat
                        dnr.Fields("idpatient").Value = identpatient
                        dnr.Fields("prixacte").Value = facfse.prest(saisiefse(i).prestfac(j)).montantpaye
                        ' The currency letter comes from devisetarif, not from the act itself.
                        If devisetarif = 0 Then
                            dnr.Fields("monnaie").Value = "F"
                        Else
                            dnr.Fields("monnaie").Value = "E"
                        End If
                        dnr.Fields("coefficient").Value = facfse.prest(saisiefse(i).prestfac(j)).coefficient
                        dnr.Fields("quantite").Value = facfse.prest(saisiefse(i).prestfac(j)).quantite
                        dnr.Fields("diviseur").Value = facfse.prest(saisiefse(i).prestfac(j)).diviseur
                        dnr.Fields("Prestation").Value = facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed
                        dnr.Fields("patient").Value = nom_prenom_patient
                        dnr.Update()
                    End If
                    j = j + 1
                Loop While j <= 201
                i = i + 1
            Loop While i <= 201
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when all rows are written and -1 on failure; rows already stored before a failure
    ''' stay in the table. Order of writing: every ereglement line, then the AMO row, then the AMC
    ''' row.
    ''' </summary>
    Public Function enregpaiement(tpAMO As Boolean, tpAMC As Boolean, dateFds As String, nom_prenom_patient As String, mode_reglement As Integer) As Integer
        Dim i As Short 'compte les tentatives d'enregistrement
        Dim nbcpm As Short 'compte la taille du tableau des paiements
        If tpAMO = True Then nbcpm = nbcpm + 1
        If tpAMC = True Then nbcpm = nbcpm + 1
        'Récupération du numéro de paiement maximal connu
        sqlstr = "select max (identpaiement) as [maxpai] from paiements"
        dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' The MAX query is opened only to read the highest id; the Null it gives on an empty table
        ' is passed through zerosinull.
        If dnr.EOF And dnr.BOF Then
            MsgBox("Enregistrement des paiements impossible ") : Return -1
        End If
        Dim maxpai As Integer = zerosinull(dnr.Fields("maxpai"))
        Dim maxipr As Short = ereglement.nbpai
        PAI_INDP = 1
        While PAI_INDP <= maxipr
            maxpai = maxpai + 1
            sqlstr = "select * from paiements where identpaiement=" & Trim(Str(maxpai)) & ""
            dnr.Close()
            dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' A row found means this id is already used.
            If dnr.EOF = False Or dnr.BOF = False Then
                i = i + 1
                ' i is not reset between phases, so taken ids met here also count toward the AMO
                ' and AMC limits.
                If i >= 5 Then
                    MsgBox("Enregistrement des paiements impossible ")

                    dnr.Close() : dnr = Nothing : Return -1
                End If
            Else
                'Enregistrement TP TIERS PAYANT
                dnr.AddNew()
                dnr.Fields("nofse").Value = facfse.ident.nofse(indicefse)
                dnr.Fields("montantpaye").Value = ereglement.pai(PAI_INDP).montantpaye
                dnr.Fields("montantdu").Value = ereglement.pai(PAI_INDP).montantpaye
                dnr.Fields("montanttotal").Value = facfse.ident.mttotal
                dnr.Fields("novisite").Value = facfse.ident.nofse(indicefse)
                dnr.Fields("patient").Value = nom_prenom_patient
                ' A blank payer falls back to the last line's payer, pai(nbpai); either value is
                ' cut to 50 characters.
                If Not ereglement.pai(PAI_INDP).payeur = "" Then
                    If Len(ereglement.pai(PAI_INDP).payeur) <= 50 Then
                        dnr.Fields("payeur").Value = ereglement.pai(PAI_INDP).payeur
                    Else
                        dnr.Fields("payeur").Value = Left(ereglement.pai(PAI_INDP).payeur, 50)
                    End If
                ElseIf Not ereglement.pai(ereglement.nbpai).payeur = "" Then
                    If Len(ereglement.pai(ereglement.nbpai).payeur) <= 50 Then
                        dnr.Fields("payeur").Value = ereglement.pai(ereglement.nbpai).payeur
                    Else
                        dnr.Fields("payeur").Value = Left(ereglement.pai(ereglement.nbpai).payeur, 50)
                    End If
                End If
                ' hp is stored as the text 0 or 1, with any nonzero value becoming 1.
                If ereglement.pai(PAI_INDP).hp = 0 Then
                    dnr.Fields("hp").Value = "0"
                Else
                    dnr.Fields("hp").Value = "1"
                End If
                dnr.Fields("identps").Value = identtableprat
                dnr.Fields("identpatient").Value = identpatient
                dnr.Fields("devise").Value = ereglement.pai(PAI_INDP).monnaie
                dnr.Fields("datefds").Value = dateFds
                dnr.Fields("datepaiement").Value = dateFds
                dnr.Fields("datevisite").Value = dateFds
                dnr.Fields("remisenbanque").Value = ""
                ' Third-party lines always get mode 9 with a blank bank. Codes 1 and 5 map to DIF,
                ' 2 and 3 to CPAM, 4 to AMG; any other nonzero code leaves both fields unset.
                If Not ereglement.pai(PAI_INDP).typetp = 0 Then
                    dnr.Fields("banquepayeur").Value = ""
                    Select Case ereglement.pai(PAI_INDP).typetp
                        Case 1
                            dnr.Fields("modereglement").Value = "9"
                            dnr.Fields("typetierspayant").Value = "DIF"

                        Case 2

                            dnr.Fields("modereglement").Value = "9"
                            dnr.Fields("typetierspayant").Value = "CPAM"

                        Case 3

                            dnr.Fields("modereglement").Value = "9"
                            dnr.Fields("typetierspayant").Value = "CPAM"

                        Case 4

                            dnr.Fields("modereglement").Value = "9"
                            dnr.Fields("typetierspayant").Value = "AMG"

                        Case 5

                            dnr.Fields("modereglement").Value = "9"
                            dnr.Fields("typetierspayant").Value = "DIF"

                    End Select
                Else
                    dnr.Fields("typetierspayant").Value = ""
                    ' The mode comes from the mode_reglement argument, not from the line's
                    ' modereg; values of 10 or more are stored as 0.
                    If mode_reglement < 10 Then
                        dnr.Fields("modereglement").Value = mode_reglement
                    Else
                        dnr.Fields("modereglement").Value = 0
                    End If
                    ' Modes 0 and 3 store a blank bank; every other mode stores the trimmed
                    ' codbanq.
                    If ereglement.pai(PAI_INDP).modereg = 0 Then
                        dnr.Fields("banquepayeur").Value = ""
                    ElseIf ereglement.pai(PAI_INDP).modereg = 3 Then
                        dnr.Fields("banquepayeur").Value = ""
                    Else
                        dnr.Fields("banquepayeur").Value = Trim(ereglement.pai(PAI_INDP).codbanq)
                    End If
                End If

                dnr.Fields("identpaiement").Value = maxpai
                dnr.Update()
                PAI_INDP = PAI_INDP + 1
            End If
        End While

        'Enregistrement TP AMO
        If tpAMO = True And montantr1910 <> 0 Then
            ' Written only when tpAMO is set and montantr1910 is nonzero. It probes the next free
            ' id the same way, sharing the counter i.
            Do
                maxpai = maxpai + 1
                sqlstr = "select * from paiements where identpaiement=" & Trim(Str(maxpai)) & ""
                dnr.Close()
                dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If dnr.EOF And dnr.BOF Then Exit Do
                i = i + 1
                If i >= 5 Then
                    MsgBox("Enregistrement des paiements TPAMO impossible ")
                    Return -1
                End If
            Loop
            ' Records the amount owed with nothing paid yet; the currency follows devisetarif
            ' rather than any line's monnaie.
            dnr.AddNew()
            dnr.Fields("nofse").Value = facfse.ident.nofse(indicefse)
            dnr.Fields("montantpaye").Value = 0
            dnr.Fields("montantdu").Value = montantr1910
            dnr.Fields("montanttotal").Value = facfse.ident.mttotal
            dnr.Fields("novisite").Value = facfse.ident.nofse(indicefse)
            dnr.Fields("patient").Value = nom_prenom_patient
            dnr.Fields("hp").Value = ""
            dnr.Fields("identps").Value = identtableprat
            dnr.Fields("identpatient").Value = identpatient
            dnr.Fields("datefds").Value = dateFds
            dnr.Fields("datepaiement").Value = dateFds
            dnr.Fields("datevisite").Value = dateFds
            dnr.Fields("remisenbanque").Value = ""
            dnr.Fields("modereglement").Value = "9"
            dnr.Fields("typetierspayant").Value = "CPAM"
            dnr.Fields("payeur").Value = "CPAM"
            If devisetarif = 0 Then
                dnr.Fields("devise").Value = "F"
            Else
                dnr.Fields("devise").Value = "E"
            End If
            dnr.Fields("identpaiement").Value = maxpai
            dnr.Update()
        End If

        'Enregistrement TP AMC
        If tpAMC = True And montantc1910 <> 0 Then
            ' Mirrors the AMO block for montantc1910, marking the row COMP; it uses the same id
            ' probe and shared counter.
            Do
                maxpai = maxpai + 1
                sqlstr = "select * from paiements where identpaiement=" & Trim(Str(maxpai)) & ""
                dnr.Close()
                dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If dnr.EOF And dnr.BOF Then Exit Do
                i = i + 1
                If i >= 5 Then
                    MsgBox("Enregistrement des paiements TPAMO impossible ")
                    Return -1
                End If
            Loop
            dnr.AddNew()
            dnr.Fields("nofse").Value = facfse.ident.nofse(indicefse)
            dnr.Fields("montantpaye").Value = 0
            dnr.Fields("montantdu").Value = montantc1910
            dnr.Fields("montanttotal").Value = facfse.ident.mttotal
            dnr.Fields("novisite").Value = facfse.ident.nofse(indicefse)
            dnr.Fields("patient").Value = nom_prenom_patient
            dnr.Fields("hp").Value = ""
            dnr.Fields("identps").Value = identtableprat
            dnr.Fields("identpatient").Value = identpatient
            dnr.Fields("datefds").Value = dateFds
            dnr.Fields("datepaiement").Value = dateFds
            dnr.Fields("datevisite").Value = dateFds
            dnr.Fields("remisenbanque").Value = ""
            dnr.Fields("modereglement").Value = "9"
            dnr.Fields("typetierspayant").Value = "COMP"
            dnr.Fields("payeur").Value = "COMP"
            If devisetarif = 0 Then
                dnr.Fields("devise").Value = "F"
            Else
                dnr.Fields("devise").Value = "E"
            End If
            dnr.Fields("identpaiement").Value = maxpai
            dnr.Update()

        End If
        ' Reached only when no probe hit its limit, whether or not the AMO and AMC rows were
        ' needed.
        Return 0
    End Function
End Module
