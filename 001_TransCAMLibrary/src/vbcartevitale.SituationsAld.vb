' Reads the beneficiary data loaded into VITALE for three jobs: deciding which CMU-type contract
' applies, picking the situation and ALD codes valid on a reference date, and building a label
' list for a regime. The voir* functions are the entry points. Each returns a test value when
' testtarifs is set. Otherwise it routes by VITALE_TYPE_LECTURE and fseTLA to getsituald140, which
' scans the cbenef percc periods, or to getnouveausituald, which scans a flat block of benef
' fields. In the mode without a card it returns the caller's previous value instead, optionally
' refreshed by a forced card read. Both lookups take their date from getDateReferenceSituation and
' fall back to "0" or "0100" when no period covers it, while contratCMU140 and
' getListeLibelleVitale stand alone.
Imports System.Collections.Generic
Partial Module vbcartevitale

    '6.16 -------------------------------------------------------------------------
    Function contratCMU140(ByVal ind As Short, ByRef typedecmu As Integer, ByRef modegest As Short, ByRef datedebut As String, ByRef datefin As String, ByVal DateReference As Date, ByVal contratforce As String) As Boolean
        '---------------------------------
        'On est en 01.40 avec la nouvelle structure 9 lignes avec perdmut  et indbenef
        Dim i As Integer
        Dim datevitale As String = ""
        Dim datvite2 As String = ""
        Dim j, k As Integer
        Dim resultat As Boolean

        ' The result comes through the ByRef parameters from one of three sources: a forced
        ' contract string, the structured card data when VITALE_TYPE_LECTURE is 2, or otherwise
        ' the single mutuelle entry. Only typedecmu is reset here, so modegest, datedebut and
        ' datefin keep the caller's values unless a case matches; check the Boolean before using
        ' them.
        resultat = False
        typedecmu = 0
        If contratforce <> "" Then
            If contratforce = "         M" Then
                resultat = True
                typedecmu = 1
                modegest = 1
            ElseIf contratforce = NO_CONTRAT_CMU Then
                resultat = True
                typedecmu = 1
                modegest = 1
            ElseIf contratforce = NO_CONTRAT_CMU_BIS Then
                resultat = True
                typedecmu = 3
                modegest = 1
            ElseIf contratforce = NO_CONTRAT_CMU_TER Then
                resultat = True
                typedecmu = 10
                modegest = 1
            Else
                ' An unrecognised forced contract takes its result from facfse.ident.topcmu, but
                ' typedecmu stays 0 and modegest is left untouched.
                resultat = facfse.ident.topcmu
            End If
        ElseIf VITALE_TYPE_LECTURE = 2 Then
            ' With neither mutuelle nor complementary entries, the AMO service period decides
            ' alone. When DateReference lies within that period the function returns at once, even
            ' if the service code matches no case, and then returns False with datedebut and
            ' datefin already overwritten.
            If VITALE.cbenef(ind).nbmutuelle = 0 And VITALE.cbenef(ind).nbdonneescomp = 0 Then
                'cas particulier AMM
                datevitale = cvdatejjmmaaaa(VITALE.benef(ind).Fields(VITALE_DEBUT_SERVICE_AMO))
                datvite2 = cvdatejjmmaaaa(VITALE.benef(ind).Fields(VITALE_FIN_SERVICE_AMO))
                If IsDate(datevitale) And IsDate(datvite2) Then
                    If DateReference >= datevitale And DateReference <= datvite2 Then
                        datedebut = datevitale
                        datefin = datvite2
                        Select Case VITALE.benef(ind).Fields(VITALE_SERVICE_AMO)
                            Case "1", "01"
                                resultat = True
                                typedecmu = 1
                                modegest = 1
                            Case "2", "02"
                                resultat = True
                                typedecmu = 2
                                modegest = 1
                            Case "3", "03"
                                resultat = True
                                typedecmu = 3
                                modegest = 1
                            Case "10"
                                resultat = True
                                typedecmu = 10
                                modegest = 1
                        End Select
                        contratCMU140 = resultat
                        Exit Function
                    End If
                End If
            End If
            ' inddroitscomp140 gives the index used for both perdmut and donneescomp entries. Zero
            ' or less sends control to the service-code-only branch below.
            j = inddroitscomp140(ind, DateReference)
            If j > 0 Then
                If VITALE.cbenef(ind).nbmutuelle > 0 Then
                    ' Without perdmut periods the two dates stay empty, IsDate fails and no
                    ' mutuelle case is tested.
                    If VITALE.cbenef(ind).nbpermutuelle > 0 Then
                        datevitale = cvdatejjmmaaaa(VITALE.cbenef(ind).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS))
                        datvite2 = cvdatejjmmaaaa(VITALE.cbenef(ind).perdmut(j).Fields(VITALE_MUT_FINDROITS))
                    End If
                    If IsDate(datevitale) And IsDate(datvite2) Then
                        If DateReference >= datevitale And DateReference <= datvite2 Then
                            datedebut = datevitale
                            datefin = datvite2
                            ' These checks are independent Ifs, so a later match overwrites an
                            ' earlier one. For example, a first mutuelle equal to NO_CONTRAT_CMU
                            ' with service code "10" ends with typedecmu 11, not 1. Only the first
                            ' mutuelle entry is compared, after trimming.
                            If Trim$(VITALE.cbenef(ind).mutuelle(1).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU Then
                                resultat = True
                                typedecmu = 1
                                modegest = 1
                            End If
                            If Trim$(VITALE.cbenef(ind).mutuelle(1).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU_BIS Then
                                resultat = True
                                typedecmu = 3
                                modegest = 1
                            End If
                            If Trim$(VITALE.cbenef(ind).mutuelle(1).Fields(VITALE_MUT_IDENT)) = NO_CONTRAT_CMU_TER Then
                                resultat = True
                                typedecmu = 10
                                modegest = 1
                            End If
                            If VITALE.benef(ind).Fields(VITALE_SERVICE_AMO) = "10" Then
                                resultat = True
                                typedecmu = 11
                                modegest = 1
                            End If
                        End If
                    End If
                End If

                ' This block runs after the mutuelle one and can overwrite its result and dates.
                ' Unlike that block, it does not check that DateReference falls inside the
                ' validity period, only that both dates convert.
                If VITALE.cbenef(ind).nbdonneescomp > 0 Then
                    datevitale = cvdatejjmmaaaa(VITALE.cbenef(ind).donneescomp(j).Fields(VITALE_COMPL_DEBUTVALID))
                    datvite2 = cvdatejjmmaaaa(VITALE.cbenef(ind).donneescomp(j).Fields(VITALE_COMPL_FINVALID))
                    If IsDate(datevitale) And IsDate(datvite2) Then
                        datedebut = datevitale
                        datefin = datvite2
                        Select Case VITALE.benef(ind).Fields(VITALE_SERVICE_AMO)
                            Case "3", "03"
                                resultat = True
                                typedecmu = 23
                                modegest = 2
                            Case "10"
                                resultat = True
                                typedecmu = 30
                                modegest = 2
                        End Select
                        ' The treatment indicator is tested last, so any of the listed codes wins
                        ' over the service-code result just above and gives typedecmu 31 with
                        ' modegest 2.
                        Select Case VITALE.cbenef(ind).donneescomp(j).Fields(VITALE_COMPL_INDICTRT)
                            Case "60", "62", "63", "72", "73"
                                resultat = True
                                typedecmu = 31
                                modegest = 2
                        End Select
                    End If
                End If
            Else
                ' With no complementary entry for the date, only service code 3 gives a result,
                ' with a period running from DateReference to date_de_reference_AMO.
                If VITALE.benef(ind).Fields(VITALE_SERVICE_AMO) = "03" Or VITALE.benef(ind).Fields(VITALE_SERVICE_AMO) = "3" Then
                    resultat = True
                    typedecmu = 31
                    modegest = 1
                    datedebut = DateReference
                    datefin = date_de_reference_AMO
                End If
            End If
        Else
            '01.22 cas general
            '-----------------
            If VITALE.cbenef(ind).nbmutuelle = 1 Then

                ' Used only when exactly one mutuelle entry exists. Fields(0) is compared
                ' untrimmed, so its padding must match the constants exactly, and no case in this
                ' branch yields typedecmu 10.
                If VITALE.cbenef(ind).mutuelle(1).Fields(0) = "         M" Then
                    resultat = True
                    typedecmu = 1
                    modegest = 1
                ElseIf VITALE.cbenef(ind).mutuelle(1).Fields(0) = NO_CONTRAT_CMU Then
                    resultat = True
                    typedecmu = 1
                    modegest = 1
                ElseIf VITALE.cbenef(ind).mutuelle(1).Fields(0) = NO_CONTRAT_CMU_BIS Then
                    resultat = True
                    typedecmu = 3
                    modegest = 1
                End If

            End If
        End If

        contratCMU140 = resultat
    End Function

    ''' <summary>
    ''' Returns the situation code. The mode without a card returns anciensitu, first refreshed by a
    ''' forced read when forcagelecture is on, fsesansvitale is False and fsevalid equals "N".
    ''' Passing 0 as forcagesiserie lets the invoice's series setting influence the reference date.
    ''' </summary>
    Function voirsitu(ByVal indicebenef As Integer, ByRef anciensitu As Object, ByVal dernieredate As Date, ByVal dateexecution As Date) As String
        If testtarifs Then
            voirsitu = testsitu.Value
        Else
            If VITALE_TYPE_LECTURE = 2 Or facfse.ident.fseTLA Then
                voirsitu = getsituald140(1, indicebenef, dernieredate, 0, dateexecution)
            ElseIf VITALE_TYPE_LECTURE = 0 Then
                ' en mode sans vitale
                If forcagelecture And facfse.ident.fsesansvitale = False And facfse.ident.fsevalid = "N" Then
                    lire_carte_vitale_forcee(facfse.ident.timerLectureVitale, dateexecution, date_de_reference_AMO, facfse.ident.datpres)
                    ' After the forced read, the new value comes from the beneficiary at benec,
                    ' not indicebenef, and reaches the caller through the ByRef anciensitu.
                    anciensitu = VITALE.benef(benec).Fields(VITALE_SITUATION)
                End If
                voirsitu = anciensitu
            Else
                ' on prend la situation au dernier soin
                voirsitu = getnouveausituald(1, indicebenef, dernieredate, 0, dateexecution)
            End If
        End If
    End Function

    ''' <summary>
    ''' Same routing as voirsitu, but it passes 1 as forcagesiserie, so the reference date ignores
    ''' whether acts are in series. Its forced read needs only forcagelecture and vitale_presente,
    ''' and it receives dernieredate where voirsitu passes date_de_reference_AMO.
    ''' </summary>
    Function voirsitubis(ByVal indicebenef As Integer, ByRef anciensitu As Object, ByVal dernieredate As Object, ByVal dateexecution As Date) As String
        Dim j As Integer
        If testtarifs Then
            voirsitubis = testsitu.Value
        Else
            If VITALE_TYPE_LECTURE = 2 Or facfse.ident.fseTLA Then
                voirsitubis = getsituald140(1, indicebenef, dernieredate, 1, dateexecution)
            ElseIf VITALE_TYPE_LECTURE = 0 Or testtarifs Then
                ' en mode sans vitale
                If forcagelecture And vitale_presente Then
                    lire_carte_vitale_forcee(facfse.ident.timerLectureVitale, dateexecution, dernieredate, dateexecution)
                    anciensitu = VITALE.benef(benec).Fields(VITALE_SITUATION)
                End If
                voirsitubis = anciensitu
            Else
                ' on prend la situation au dernier soin
                voirsitubis = getnouveausituald(1, indicebenef, dernieredate, 1, dateexecution)
            End If
        End If
    End Function

    ''' <summary>
    ''' ALD counterpart of voirsitu, where typed 0 selects the ALD field instead of the situation
    ''' field. Its forced read uses the inverse invoice condition, firing when the invoice is marked
    ''' without card or fsevalid is "O", and it also requires vitale_presente.
    ''' </summary>
    Function voirald(ByVal indicebenef As Integer, ByRef ancienald As String, ByVal dernieredate As Date, ByVal dateexecution As Date) As String
        Dim j As Integer
        If testtarifs Then
            voirald = testald.Value
        Else
            If VITALE_TYPE_LECTURE = 2 Or facfse.ident.fseTLA Then
                voirald = getsituald140(0, indicebenef, dernieredate, 0, dateexecution)
            ElseIf VITALE_TYPE_LECTURE = 0 Then
                ' en mode sans vitale
                If forcagelecture And vitale_presente And (facfse.ident.fsesansvitale Or facfse.ident.fsevalid = "O") Then
                    ' dans le cas très particulier de la 1ère facture sans vitale au cabinet oubli de l'ALD
                    lire_carte_vitale_forcee(facfse.ident.timerLectureVitale, dateexecution, date_de_reference_AMO, facfse.ident.datpres)
                    ancienald = VITALE.benef(benec).Fields(VITALE_ALD)
                End If
                voirald = ancienald
            Else
                voirald = getnouveausituald(0, indicebenef, dernieredate, 0, dateexecution)
            End If
        End If
    End Function

    ''' <summary>
    ''' ALD counterpart of voirsitubis, passing forcagesiserie 1. Every parameter is ByRef, but only
    ''' ancienald is assigned here.
    ''' </summary>
    Function voiraldbis(ByRef indicebenef As Integer, ByRef ancienald As String, ByRef dernieredate As Object, ByRef dateexecution As Date) As String
        If testtarifs Then
            voiraldbis = testald.Value
        Else
            If VITALE_TYPE_LECTURE = 2 Or facfse.ident.fseTLA Then
                voiraldbis = getsituald140(0, indicebenef, dernieredate, 1, dateexecution)
            ElseIf VITALE_TYPE_LECTURE = 0 Or testtarifs Then
                ' en mode sans vitale
                If forcagelecture And vitale_presente Then
                    lire_carte_vitale_forcee(facfse.ident.timerLectureVitale, dateexecution, dernieredate, dateexecution)
                    ancienald = VITALE.benef(benec).Fields(VITALE_ALD)
                End If
                voiraldbis = ancienald
            Else
                voiraldbis = getnouveausituald(0, indicebenef, dernieredate, 1, dateexecution)
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds two lists kept aligned by index: the returned labels and the shared
    ''' listeIdentifiantsLibelleVitale holding the matching ident values. The shared list is cleared
    ''' first, so each call replaces its content, and position 0 is an empty label paired with id 0.
    ''' </summary>
    Function getListeLibelleVitale(regime As String) As List(Of String)
        Dim retour As New List(Of String)

        listeIdentifiantsLibelleVitale.Clear()
        retour.Add("")
        listeIdentifiantsLibelleVitale.Add(0)

        Try

            ' The general-scheme label without rate exemption, when found in the table, is placed
            ' right after the empty entry, ahead of the alphabetical list.
            sqlstr = "select * from libellevitale where libelle='Pas d''exo taux régime général'"
            Dim rs = bdd.OpenRecordset(sqlstr)
            If Not (rs.EOF And rs.BOF) Then
                retour.Add("Pas d'exo taux régime général")
                listeIdentifiantsLibelleVitale.Add(rs.Fields("ident").Value)
            End If
            rs.Close()
            rs = Nothing

            sqlstr = "select * from libellevitale order by libelle"
            rs = bdd.OpenRecordset(sqlstr)
            If Not (rs.EOF And rs.BOF) Then
                While Not rs.EOF
                    Dim ajoute As Boolean = True

                    ' Only rows whose couvertequiv has exactly 5 characters are kept, and
                    ' characters 2 and 3 act as a regime code. For example, a value with "10" in
                    ' those positions is kept for regime "10" and dropped for "07". It is also
                    ' dropped for any other regime, since the Case Else branch excludes 07, 09 and
                    ' 10.
                    If Len(videsinull(rs.Fields("couvertequiv"))) = 5 Then
                        Select Case regime
                            Case "07"
                                If Mid(rs.Fields("couvertequiv").Value, 2, 2) <> "07" Then ajoute = False

                            Case "10"
                                If Mid(rs.Fields("couvertequiv").Value, 2, 2) <> "10" Then ajoute = False

                            Case Else
                                If Mid(rs.Fields("couvertequiv").Value, 2, 2) = "07" Or Mid(rs.Fields("couvertequiv").Value, 2, 2) = "09" Or Mid(rs.Fields("couvertequiv").Value, 2, 2) = "10" Then ajoute = False

                        End Select
                    Else
                        ajoute = False
                    End If
                    If ajoute Then
                        ' Rows with an empty label are skipped, which keeps both lists the same
                        ' length.
                        If videsinull(rs.Fields("libelle")) <> "" Then
                            retour.Add(videsinull(rs.Fields("libelle")))
                            listeIdentifiantsLibelleVitale.Add(rs.Fields("ident").Value)
                        End If
                    End If
                    rs.MoveNext()
                End While
            End If
            rs.Close()
            rs = Nothing

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        ' A database error ends the reading and is shown to the user, and whatever was collected
        ' so far is returned.
        Return retour
    End Function

    ''' <summary>
    ''' Picks the date used to find the valid situation period. boolut is True when the caller
    ''' forces it with forcagesiserie = 1 or when the invoice acts are not in series. It is handed
    ''' to rech_date_AMO along with the invoice dates, the practitioner type and field 13 of the
    ''' current professional situation.
    ''' </summary>
    Function getDateReferenceSituation(dernieredate As Object, forcagesiserie As Short, datexec As Date) As Date
        Dim boolut As Boolean

        If forcagesiserie = 1 Then
            boolut = True
        Else
            If facfse.ident.actes_en_serie = False Then
                boolut = True
            Else
                boolut = False
            End If
        End If
        Dim retour As Date
        ' When no professional situation is loaded, today's date becomes the reference.
        If situcps(situec).Fields Is Nothing Then
            retour = Today
        Else
            ' Only a return of 1 means retour was filled; anything else falls back to Today.
            If rech_date_AMO(
                              datexec,
                              facfse.ident.datpres,
                              facfse.ident.datfse,
                              vbcartecps.typps,
                              situcps(situec).Fields(13),
                              boolut,
                              dernieredate,
                              retour,
                              VITALE.assure.Fields(VITALE_CODE_REGIME)) = 1 Then
            Else
                retour = Today
            End If

        End If
        Return retour
    End Function

    ''' <summary>
    ''' Scans the flat benef fields for the period covering the reference date and returns its
    ''' 0-based index, or -1 if none does. indiceSitu is set ByRef to the first field of the period
    ''' list, so getnouveausituald can read from it.
    ''' </summary>
    Function getIndexSituAld(indicebenef As Integer, dernieredate As Object, forcagesiserie As Short, datexec As Date, ByRef indiceSitu As Short) As Integer
        Dim i As Short
        Dim dateref As Date
        Dim datvitale2, datevitale As Date

        dateref = getDateReferenceSituation(dernieredate, forcagesiserie, datexec)

        Dim nbsitu As Short = Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))
        Dim nbald As Short = Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(nbsitu) + 1))

        ' The fields run as follows: AMO period count, 2 fields per AMO period, ALD period count,
        ' 2 fields per ALD period, situation period count, then 4 fields per period. With nbsitu 2
        ' and nbald 1, and P as VITALE_NOMBRE_PERIODES_DROITS_AMO, the count sits at P + 8 and
        ' indiceSitu is P + 9.
        indiceSitu = VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * nbsitu + 1 + 2 * nbald + 1 + 1

        For i = 0 To CShort(Val(VITALE.benef(indicebenef).Fields(indiceSitu - 1))) - 1

            ' An empty start or end bound is replaced by a far past or far future date, so an
            ' open-ended period always covers the reference date on that side.
            If VITALE.benef(indicebenef).Fields(indiceSitu + 4 * i) = "" Then
                datevitale = "01/01/1800"
            Else
                datevitale = cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(indiceSitu + 4 * i))
            End If

            If VITALE.benef(indicebenef).Fields(indiceSitu + 4 * i + 1) = "" Then
                datvitale2 = "31/12/3999"
            Else
                datvitale2 = cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(indiceSitu + 4 * i + 1))
            End If

            ' The first period containing the reference date wins, and both bounds are inclusive.
            If datevitale <= dateref And datvitale2 >= dateref Then Return i
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Same search over the cbenef percc periods, whose Fields 0 and 1 hold start and end. Indexes
    ''' are 1-based here, so a match is at least 1 and -1 still means none.
    ''' </summary>
    Function getIndexSituAld140(indicebenef As Integer, dernieredate As Object, forcagesiserie As Short, datexec As Date) As Integer
        Dim i As Integer
        Dim dateref As Date
        Dim datvitale2, datevitale As Date

        dateref = getDateReferenceSituation(dernieredate, forcagesiserie, datexec)

        For i = 1 To VITALE.cbenef(indicebenef).nbpercc
            If VITALE.cbenef(indicebenef).percc(i).Fields(0) = "" Then
                datevitale = "01/01/1800"
            Else
                datevitale = cvdatejjmmaaaa(VITALE.cbenef(indicebenef).percc(i).Fields(0))
            End If
            ' An end value naming a day that does not exist is rewritten to the previous day
            ' before conversion. The rewrite is made in the card data itself, so it persists for
            ' later reads.
            If VITALE.cbenef(indicebenef).percc(i).Fields(1) = "199802290000" Then
                VITALE.cbenef(indicebenef).percc(i).Fields(1) = "199802280000"
            End If
            If VITALE.cbenef(indicebenef).percc(i).Fields(1) = "" Then
                datvitale2 = "31/12/3999"
            Else
                datvitale2 = cvdatejjmmaaaa(VITALE.cbenef(indicebenef).percc(i).Fields(1))
            End If
            If datevitale <= dateref And datvitale2 >= dateref Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' typed selects which of the period's two value fields is returned: 0 reads offset 2 (the ALD
    ''' functions) and 1 reads offset 3 (the situation functions). For example, with indiceSitu at P
    ''' + 9, found 1 and typed 1, it reads field P + 16. Without a covering period it returns "0"
    ''' for ALD and "0100" for situation.
    ''' </summary>
    Function getnouveausituald(typed As Short, indicebenef As Integer, dernieredate As Object, forcagesiserie As Short, datexec As Date) As String
        Dim i As Integer
        Dim idebutrecherche As Short = 0
        Dim found As Integer = getIndexSituAld(indicebenef, dernieredate, forcagesiserie, datexec, idebutrecherche)

        If found >= 0 Then
            Return (VITALE.benef(indicebenef).Fields(idebutrecherche + 4 * found + 2 + typed))
        Else
            If typed = 0 Then
                Return "0"
            Else
                Return "0100"
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads Fields(typed + 2) of the matched percc period, which is 2 for ALD and 3 for situation,
    ''' with the same "0" and "0100" defaults as getnouveausituald.
    ''' </summary>
    Function getsituald140(typed As Short, indicebenef As Integer, dernieredate As Object, forcagesiserie As Short, datexec As Date) As String
        Dim found As Integer = getIndexSituAld140(indicebenef, dernieredate, forcagesiserie, datexec)
        If found >= 0 Then
            Return (VITALE.cbenef(indicebenef).percc(found).Fields(typed + 2))
        Else
            If typed = 0 Then
                Return "0"
            Else
                Return "0100"
            End If
        End If
    End Function

End Module
