' Works out, for a beneficiary read from a Vitale card, whether a CMU-type complementary contract
' applies and which situation and ALD codes to bill with, and fills a combo box with Vitale labels
' from the database. The four voir functions share one dispatch on the module-level
' VITALE_TYPE_LECTURE. Mode 2, or formsoin.mdfse(4) checked, goes to getsituald140. Mode 0 returns
' the caller's previous value, optionally refreshed by a forced card read. Any other mode goes to
' getnouveausituald, which scans the beneficiary's flat field list. Everything reads shared module
' state (VITALE, formsoin, facfse, testtarifs, forcagelecture), and Option Compare Text makes
' every string comparison here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module vbcartevitale

    ''' <summary>
    ''' Blanks the patient and insured identity fields on formsoin, but only the listed t and r
    ''' indexes (t 2–3, r 2–6 and 10–12); other indexes keep their text.
    ''' </summary>
    Sub affnoupatient()
        formsoin.t(2).Text = ""
        formsoin.t(3).Text = ""
        formsoin.nompat.Text = ""
        formsoin.prenompat.Text = ""
        formsoin.nomass.Text = ""
        formsoin.prenomass.Text = ""
        formsoin.Labdnaiss.Text = ""
        formsoin.r(2).Text = ""
        formsoin.r(3).Text = ""
        formsoin.r(4).Text = ""
        formsoin.r(5).Text = ""
        formsoin.r(6).Text = ""
        formsoin.r(10).Text = ""
        formsoin.r(11).Text = ""
        formsoin.r(12).Text = ""
    End Sub

    ''' <summary>
    ''' Reports its result through the ByRef outputs. When nothing matches, only typedecmu is reset
    ''' (to 0); modegest, datedebut and datefin keep whatever the caller passed, so callers must not
    ''' read them unless True is returned. A forced contract number takes precedence, then mode 2
    ''' card data, then the single-mutuelle check used by other modes.
    ''' </summary>
    Function contratCMU140(ByVal ind As Short, ByRef typedecmu As Integer, ByRef modegest As Short, ByRef datedebut As String, _
                           ByRef datefin As String, ByVal DateReference As DateTime, ByVal contratforce As String) As Boolean
        Dim cs1 As String = ""
        Dim cs2 As String = ""
        contratCMU140 = False
        typedecmu = 0
        Dim nodroits As Integer
        Dim serviceamo As String

        ' A non-empty forced contract number overrides the card entirely; an unrecognised one
        ' falls back to facfse.ident.topcmu.
        If contratforce <> "" Then
            If contratforce = "         M" Then
                contratCMU140 = True
                typedecmu = 1
                modegest = 1
            ElseIf contratforce = NO_CONTRAT_CMU Then
                contratCMU140 = True
                typedecmu = 1
                modegest = 1
            ElseIf contratforce = NO_CONTRAT_CMU_BIS Then
                contratCMU140 = True
                typedecmu = 3
                modegest = 1
            ElseIf contratforce = NO_CONTRAT_CMU_TER Then
                contratCMU140 = True
                typedecmu = 10
                modegest = 1
            Else
                contratCMU140 = facfse.ident.topcmu
            End If
        Else
            If VITALE_TYPE_LECTURE = 2 Then
                ' The AMO service period is used only when the beneficiary has neither mutuelle
                ' nor complementary blocks. If DateReference falls inside it, the function exits
                ' there even when the service code is none of 1, 2, 3 or 10, returning False.
                ' Invalid or non-covering dates fall through to the complementary rights check.
                If VITALE.cbenef(ind).nbmutuelle = 0 And VITALE.cbenef(ind).nbdonneescomp = 0 Then
                    cs1 = cvdatejjmmaaaa(VITALE.benef(ind).Fields(VITALE_DEBUT_SERVICE_AMO))
                    cs2 = cvdatejjmmaaaa(VITALE.benef(ind).Fields(VITALE_FIN_SERVICE_AMO))
                    ' IsDate is checked before CDate so an empty or malformed card date does not
                    ' raise a conversion error.
                    If IsDate(cs1) And IsDate(cs2) Then
                        If DateReference >= CDate(cs1) And DateReference <= CDate(cs2) Then
                            datedebut = cs1
                            datefin = cs2
                            serviceamo = VITALE.benef(ind).Fields(VITALE_SERVICE_AMO)
                            If serviceamo = "1" Or serviceamo = "01" Then
                                contratCMU140 = True
                                typedecmu = 1
                                modegest = 1
                            ElseIf serviceamo = "2" Or serviceamo = "02" Then
                                contratCMU140 = True
                                typedecmu = 2
                                modegest = 1
                            ElseIf serviceamo = "3" Or serviceamo = "03" Then
                                contratCMU140 = True
                                typedecmu = 3
                                modegest = 1

                            ElseIf serviceamo = "10" Then
                                contratCMU140 = True
                                typedecmu = 10
                                modegest = 1
                            End If
                            Exit Function
                        End If
                    End If
                End If
                ' A positive result is used directly as the index into both perdmut and
                ' donneescomp; zero or less takes the Else branch below.
                nodroits = inddroitscomp140(ind, VITALE.benef(ind).Fields(VITALE_COMPL_OUVERTURE_DROITS), DateReference)
                If nodroits > 0 Then
                    If VITALE.cbenef(ind).nbmutuelle > 0 Then
                        ' With no period entries, cs1 and cs2 are still empty here because the AMO
                        ' block above runs only when nbmutuelle is 0. IsDate then fails and the
                        ' mutuelle checks are skipped.
                        If VITALE.cbenef(ind).nbpermutuelle > 0 Then
                            cs1 = cvdatejjmmaaaa(VITALE.cbenef(ind).perdmut(nodroits).Fields(VITALE_MUT_DEBUTDROITS))
                            cs2 = cvdatejjmmaaaa(VITALE.cbenef(ind).perdmut(nodroits).Fields(VITALE_MUT_FINDROITS))
                        End If
                        If IsDate(cs1) And IsDate(cs2) Then
                            If DateReference >= CDate(cs1) And DateReference <= CDate(cs2) Then
                                datedebut = cs1
                                datefin = cs2
                                ' These are separate Ifs, not ElseIf, so a later match overwrites
                                ' an earlier one. Service AMO "10" always ends with typedecmu 11,
                                ' even if the contract number also matched. Only the first
                                ' mutuelle entry is compared.
                                If Trim(VITALE.cbenef(ind).mutuelle(1).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU Then
                                    contratCMU140 = True
                                    typedecmu = 1
                                    modegest = 1
                                End If
                                If Trim(VITALE.cbenef(ind).mutuelle(1).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU_BIS Then
                                    contratCMU140 = True
                                    typedecmu = 3
                                    modegest = 1
                                End If
                                If Trim(VITALE.cbenef(ind).mutuelle(1).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU_TER Then
                                    contratCMU140 = True
                                    typedecmu = 10
                                    modegest = 1
                                End If
                                If VITALE.benef(ind).Fields(VITALE_SERVICE_AMO) = "10" Then
                                    contratCMU140 = True
                                    typedecmu = 11
                                    modegest = 1
                                End If
                            End If
                        End If
                    End If
                    ' Uses the same nodroits index as the mutuelle block, so a match there can be
                    ' overwritten here. Once both dates are valid the function exits even if
                    ' nothing matched, keeping any earlier result.
                    If VITALE.cbenef(ind).nbdonneescomp > 0 Then
                        cs1 = cvdatejjmmaaaa(VITALE.cbenef(ind).donneescomp(nodroits).Fields(VITALE_COMPL_DEBUTVALID))
                        cs2 = cvdatejjmmaaaa(VITALE.cbenef(ind).donneescomp(nodroits).Fields(VITALE_COMPL_FINVALID))
                        If IsDate(cs1) And IsDate(cs2) Then
                            datedebut = cs1
                            datefin = cs2
                            Dim typedroit As String = VITALE.benef(ind).Fields(VITALE_SERVICE_AMO)
                            If typedroit = "3" Or typedroit = "03" Then
                                contratCMU140 = True
                                typedecmu = 23
                                modegest = 2
                            ElseIf typedroit = "10" Then
                                contratCMU140 = True
                                typedecmu = 30
                                modegest = 2
                            End If
                            '60=acs   // 62=aacs   // 63=rsa-activite  // 72=etranger inscrit //73=etranger-urgence ou //par rattrapage)
                            Select Case VITALE.cbenef(ind).donneescomp(nodroits).Fields(VITALE_COMPL_INDICTRT)
                                Case "60", "62", "63", "72", "73"
                                    contratCMU140 = True
                                    typedecmu = 31
                                    modegest = 2
                            End Select
                            Exit Function
                        End If
                    End If
                Else
                    ' With no matching rights period, service AMO 3 alone yields type 31.
                    ' datedebut becomes DateReference, implicitly converted to text under Option
                    ' Strict Off.
                    If VITALE.benef(ind).Fields(VITALE_SERVICE_AMO) = "03" Or VITALE.benef(ind).Fields(VITALE_SERVICE_AMO) = "3" Then
                        contratCMU140 = True
                        typedecmu = 31
                        modegest = 1
                        datedebut = DateReference
                        datefin = date_de_reference_AMO
                    End If
                    Exit Function
                End If
            Else
                ' Outside mode 2, exactly one mutuelle entry is required, and field 0 is compared
                ' untrimmed, so padding must match exactly. This branch has no case for
                ' NO_CONTRAT_CMU_TER.
                If VITALE.cbenef(ind).nbmutuelle = 1 Then
                    If VITALE.cbenef(ind).mutuelle(1).Fields(0) = "         M" Then
                        contratCMU140 = True
                        typedecmu = 1
                        modegest = 1
                    ElseIf VITALE.cbenef(ind).mutuelle(1).Fields(0) = NO_CONTRAT_CMU Then
                        contratCMU140 = True
                        typedecmu = 1
                        modegest = 1
                    ElseIf VITALE.cbenef(ind).mutuelle(1).Fields(0) = NO_CONTRAT_CMU_BIS Then
                        contratCMU140 = True
                        typedecmu = 3
                        modegest = 1
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Test mode short-circuits with testsitu. In mode 0, anciensitu is refreshed by a forced read
    ''' only when forcagelecture is set, fsessvitale is not checked and fsevalid is not unchecked.
    ''' The new value is taken from the beneficiary at benec, and because anciensitu is ByRef, the
    ''' caller's copy is updated too.
    ''' </summary>
    Function voirsitu(ByVal indicebenef As Integer, ByRef anciensitu As Object, _
                      ByVal dernieredate As DateTime, ByVal dateexecution As DateTime) As String
        If testtarifs = True Then
            Return testsitu.Value
        End If
        If VITALE_TYPE_LECTURE = 2 Or formsoin.mdfse(4).Checked Then
            Return getsituald140(1, indicebenef, dernieredate, 0, dateexecution)
        Else
            If VITALE_TYPE_LECTURE = 0 Then
                If forcagelecture And Not (formsoin.fsessvitale.CheckState = CheckState.Checked) And Not (formsoin.fsevalid.CheckState = CheckState.Unchecked) Then
                    lire_carte_vitale_forcee(Mmain.fMainForm.timervitale, dateexecution, date_de_reference_AMO, facfse.ident.datpres)
                    anciensitu = VITALE.benef(benec).Fields(VITALE_SITUATION)
                End If
                Return anciensitu
            Else
                Return getnouveausituald(1, indicebenef, dernieredate, 0, dateexecution)
            End If
        End If
    End Function

    ''' <summary>
    ''' Unlike voirsitu, this passes 1 as the series-forcing flag, so getnouveausituald always
    ''' forces the series. The forced read requires vitpresente and uses dernieredate as its
    ''' reference date instead of date_de_reference_AMO.
    ''' </summary>
    Function voirsitubis(ByVal indicebenef As Integer, ByRef anciensitu As Object, _
                         ByVal dernieredate As Object, ByVal dateexecution As DateTime) As String
        If testtarifs = True Then
            Return testsitu.Value
        End If
        If VITALE_TYPE_LECTURE = 2 Or formsoin.mdfse(4).Checked Then
            Return getsituald140(1, indicebenef, dernieredate, 1, dateexecution)
        Else
            If VITALE_TYPE_LECTURE = 0 Or testtarifs Then
                If forcagelecture And vitpresente Then
                    lire_carte_vitale_forcee(Mmain.fMainForm.timervitale, dateexecution, dernieredate, dateexecution)
                    anciensitu = VITALE.benef(benec).Fields(VITALE_SITUATION)
                End If
                Return anciensitu
            Else
                Return getnouveausituald(1, indicebenef, dernieredate, 1, dateexecution)
            End If
        End If
    End Function
    ''' <summary>
    ''' Passes 0 as the selector, so the ALD entry is read rather than the situation. The forced
    ''' read needs forcagelecture and vitpresente, and is skipped only when both fsessvitale and
    ''' fsevalid are unchecked.
    ''' </summary>
    Function voirald(ByVal indicebenef As Integer, ByRef ancienald As String, _
                      ByVal dernieredate As DateTime, ByVal dateexecution As DateTime) As String
        If testtarifs = True Then
            Return testald.Value
        End If
        If VITALE_TYPE_LECTURE = 2 Or formsoin.mdfse(4).Checked Then
            Return getsituald140(0, indicebenef, dernieredate, 0, dateexecution)
        Else
            If VITALE_TYPE_LECTURE = 0 Then
                If forcagelecture And vitpresente And Not (formsoin.fsessvitale.CheckState = CheckState.Unchecked And formsoin.fsevalid.CheckState = CheckState.Unchecked) Then
                    lire_carte_vitale_forcee(Mmain.fMainForm.timervitale, dateexecution, date_de_reference_AMO, facfse.ident.datpres)
                    ancienald = VITALE.benef(benec).Fields(VITALE_ALD)
                End If
                Return ancienald
            Else
                Return getnouveausituald(0, indicebenef, dernieredate, 0, dateexecution)
            End If
        End If

    End Function
    ''' <summary>
    ''' Every parameter is ByRef, so the caller's ancienald is replaced when a forced read happens.
    ''' Otherwise this mirrors voirsitubis for the ALD value.
    ''' </summary>
    Function voiraldbis(ByRef indicebenef As Integer, ByRef ancienald As Object, ByRef dernieredate As Object, ByRef dateexecution As DateTime) As String
        If testtarifs = True Then
            Return testald.Value()
        End If
        If VITALE_TYPE_LECTURE = 2 Or formsoin.mdfse(4).Checked Then
            Return getsituald140(0, indicebenef, dernieredate, 1, dateexecution)
        Else
            If (VITALE_TYPE_LECTURE = 0) Or testtarifs Then
                If forcagelecture And vitpresente Then
                    lire_carte_vitale_forcee(Mmain.fMainForm.timervitale, dateexecution, dernieredate, dateexecution)
                    ancienald = VITALE.benef(benec).Fields(VITALE_ALD)
                End If
                Return ancienald
            Else
                Return getnouveausituald(0, indicebenef, dernieredate, 1, dateexecution)
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds the list in three stages: a blank entry with item data 0, then the "Pas d'exo taux
    ''' régime général" label if it exists, then every label sorted by name and filtered by regime.
    ''' That label can appear twice if it also passes the filter. Under On Error Resume Next a
    ''' failing step is skipped silently.
    ''' </summary>
    Sub chargercombolibellesvitale(ByRef forme As Object, ByRef regime As String)
        Dim rs As DAO.Recordset
        Dim autorisation As Boolean

        On Error Resume Next
        forme.Combo1.items.clear
        forme.Combo1.items.Add("")
        SetItemData(forme.combo1, forme.Combo1.items.count - 1, 0)

        ' The doubled quote escapes the apostrophe inside the SQL literal.
        sqlstr = "select * from libellevitale where libelle='Pas d''exo taux régime général'"
        rs = bdd.OpenRecordset(sqlstr)
        ' A recordset that is at both EOF and BOF is empty, so nothing is added.
        If rs.EOF And rs.BOF Then
        Else
            forme.Combo1.items.Add("Pas d'exo taux régime général")
            SetItemData(forme.combo1, forme.Combo1.items.count - 1, rs.Fields("ident").Value)
        End If
        rs.Close()
        rs = Nothing

        sqlstr = "select * from libellevitale order by libelle"
        rs = bdd.OpenRecordset(sqlstr)
        If rs.EOF And rs.BOF Then
        Else
            Do While Not rs.EOF
                autorisation = True
                ' A row is listed only when couvertequiv is exactly 5 characters, with null turned
                ' into an empty string by Videsinull. Characters 2–3 are then compared with the
                ' regime.
                If Len(Videsinull(rs.Fields("couvertequiv"))) = 5 Then
                    Select Case regime
                        Case "07"
                            If Mid(rs.Fields("couvertequiv").Value, 2, 2) <> "07" Then
                                autorisation = False
                            End If
                        Case "10"
                            If Mid(rs.Fields("couvertequiv").Value, 2, 2) <> "10" Then
                                autorisation = False
                            End If
                        ' Regimes other than 07 and 10 exclude codes 07, 09 and 10. For example,
                        ' "X07YY" yields "07", so it is shown for regime "07" and hidden for "01".
                        Case Else
                            If Mid(rs.Fields("couvertequiv").Value, 2, 2) = "07" Or Mid(rs.Fields("couvertequiv").Value, 2, 2) = "09" Or Mid(rs.Fields("couvertequiv").Value, 2, 2) = "10" Then
                                autorisation = False
                            End If
                    End Select
                Else
                    autorisation = False
                End If
                If autorisation Then
                    ' Rows with an empty label are skipped even when authorised.
                    If Videsinull(rs.Fields("libelle")) <> "" Then
                        forme.Combo1.items.Add(Videsinull(rs.Fields("libelle")))
                        SetItemData(forme.combo1, forme.Combo1.items.count - 1, rs.Fields("ident").Value)
                    End If
                End If
                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing
        ' forme is ByRef, so this also clears the caller's variable.
        forme = Nothing
    End Sub

    ''' <summary>
    ''' Returns the value at offset 2 (typed 0, used by the ALD callers) or offset 3 (typed 1) of
    ''' the payment-rank period containing the execution date. forcagesiserie 1 always forces the
    ''' series; otherwise forcing is on only while actserie is unchecked.
    ''' </summary>
    Function getnouveausituald(ByVal typed As Short, ByVal indicebenef As Integer, ByVal dernieredate As Object, _
        ByVal forcagesiserie As Short, ByVal datexec As DateTime) As String
        Dim dateexecution As Date
        Dim debpaierang As Date
        Dim finpaierang As Date
        Dim indicepaierang As Short
        Dim nbsurgen As Short
        Dim nbsurenc As Short
        Dim nblignes As Short
        Dim nbpaieco As Short
        Dim forcageserie As Boolean
        Dim j As Integer


        If forcagesiserie <> 1 Then
            If formsoin.actserie.CheckState <> CheckState.Checked Then
                forcageserie = True
            Else
                forcageserie = False
            End If
        Else
            forcageserie = True
        End If

        'utilisation de la fonction qui recherche si ant (aldsitant) ou nouvelle en regardant la dernière date
        j = rech_date_AMO(CStr(datexec), facfse.ident.datpres, facfse.ident.datfse, typps, situcps(situec).Fields(13), forcageserie, dernieredate, dateexecution, VITALE.assure.Fields(VITALE_CODE_REGIME))
        ' rech_date_AMO fills dateexecution through its ByRef argument. Unless it returns 1, the
        ' current time is used instead.
        If j <> 1 Then
            dateexecution = Now
        End If
        ' The fields start at VITALE_NOMBRE_PERIODES_DROITS_AMO (call it B) with a count and two
        ' fields per entry, then a second count with two fields each, then the payment-rank count
        ' with four fields each. For example, counts 1 and 2 put the payment count at B+2+1+4+1 =
        ' B+8, and entries start at B+9.
        nbsurgen = CShort(Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)))
        nbsurenc = CShort(Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(nbsurgen) + 1)))
        nblignes = CShort(VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * nbsurgen + 1 + 2 * nbsurenc + 1)
        nbpaieco = CShort(Val(VITALE.benef(indicebenef).Fields(CInt(nblignes))))
        nblignes = nblignes + 1
        Dim nbpc As Short
        For nbpc = 0 To nbpaieco - 1
            ' An empty start date means open-ended back to 1800, and an empty end date open-ended
            ' to 3999. Each period therefore still compares cleanly against the execution date.
            If VITALE.benef(indicebenef).Fields(nblignes + 4 * nbpc) = "" Then
                debpaierang = CDate("01/01/1800")
            Else
                debpaierang = CDate(cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(nblignes + 4 * nbpc)))
            End If
            If VITALE.benef(indicebenef).Fields(nblignes + 4 * nbpc + 1) = "" Then
                finpaierang = CDate("31/12/3999")
            Else
                finpaierang = CDate(cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(nblignes + 4 * nbpc + 1)))
            End If
            ' The first period containing the date wins, and Exit For leaves nbpc at its index.
            ' With no match the loop leaves nbpc equal to nbpaieco.
            If debpaierang <= dateexecution And finpaierang >= dateexecution Then

                Exit For
            End If
        Next nbpc
        indicepaierang = (nbpc)
        ' When no period covers the date (including a zero count), fixed defaults are returned:
        ' "0" for typed 0 and "0100" otherwise.
        If indicepaierang < nbpaieco Then
            Return VITALE.benef(indicebenef).Fields(nblignes + 4 * nbpc + 2 + typed)
        Else
            If typed = 0 Then
                Return "0"
            Else
                Return "0100"
            End If
        End If

    End Function
End Module
