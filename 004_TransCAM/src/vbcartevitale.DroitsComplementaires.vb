' Decides, for one beneficiary in the VITALE card data, whether complementary cover applies on a
' given date and which contract number backs it. nocontratcomp and voirdroitscomp follow the same
' order of checks. A checked CASAME box on Formsoin wins first. Next, casspecialsansperiode
' accepts special regimes that carry no periods. After that the perdmut periods are scanned when
' any exist, and the donneescomp periods otherwise. Card dates are stored as YYYYMMDD and rebuilt
' as DD/MM/YYYY before IsDate and CDate, and a date is covered when start <= date <= end, with
' both ends included.
Option Compare Text

Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Partial Module vbcartevitale













    ''' <summary>
    ''' Returns the contract number for dateavoir, or an empty string when no period covers it or a
    ''' period date does not parse. In the perdmut branch the answer is always mutuelle(1)'s
    ''' identifier, whichever period matched, and only when nbmutuelle is above zero. In the
    ''' donneescomp branch it is the COMPB2 field of the matching entry itself.
    ''' </summary>
    Public Function nocontratcomp(ByVal indicebenef As Short, ByVal nocontrat As String, ByVal dateavoir As Date) As String
        'fonction identique à voirdroitscomp mais renvoit le nom de contrat et non le status d'ouverture
        Dim i As Short
        Dim datedefaux As String
        Dim datedebutpermutue As Date
        Dim datefinpermutue As Date
        Dim datedebutfr As Date
        Dim datefinfr As Date
        Dim caampneant As Boolean
        ' Set first so that every Exit Function below that assigns nothing still returns an empty
        ' string.
        nocontratcomp = ""
        caampneant = Formsoin.CASAME.CheckState = CheckState.Checked
        ' A checked CASAME box skips all card data and forces the AME contract number.
        If caampneant = True Then
            'en cas de CAAM on retient le contrat AME
            nocontratcomp = NO_CONTRAT_AME
            Exit Function
        Else
            ' Special regimes without periods return the first mutuelle entry's identifier
            ' directly, with no date test.
            If casspecialsansperiode(VITALE.cbenef(indicebenef).nbpermutuelle, VITALE.cbenef(indicebenef).nbmutuelle, VITALE.assure.Fields(VITALE_CODE_REGIME), indicebenef) = True Then
                nocontratcomp = VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_IDENT)
                Exit Function
            End If
            'on utilise le contexte de valeur du foyer principal
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                'on lit les périodes de validité de chacune dans les mutuelles
                ' on prend la première
                For i = 1 To VITALE.cbenef(indicebenef).nbpermutuelle Step 1
                    ' Characters 7-8 are the day, 5-6 the month and 1-4 the year, so a YYYYMMDD
                    ' field becomes DD/MM/YYYY, which IsDate and CDate can parse.
                    datedefaux = Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    ' A bad start or end date abandons the whole search and returns an empty
                    ' string, even if a later period would have matched.
                    If IsDate(datedefaux) = False Then
                        Exit Function
                    End If
                    datedebutpermutue = CDate(datedefaux)
                    datedefaux = Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If IsDate(datedefaux) = False Then
                        Exit Function
                    End If
                    datefinpermutue = CDate(datedefaux)
                    If VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                        ' DateDiff(dateavoir, start) <= 0 means start is on or before dateavoir,
                        ' and DateDiff(dateavoir, end) >= 0 means end is on or after it. The first
                        ' period that passes both tests wins.
                        If (DateDiff(DateInterval.Day, dateavoir, datedebutpermutue) <= 0 And DateDiff(DateInterval.Day, dateavoir, datefinpermutue) >= 0) = True Then
                            nocontratcomp = VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_IDENT)
                            Exit Function
                        End If
                    End If
                Next
                ' Reached when no period covers dateavoir, or when nbmutuelle is zero so no period
                ' can supply a value.
                nocontratcomp = ""
            Else
                If VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then
                    'on lit les périodes de validité de chacune dans les mutuelles
                    ' on prend la première
                    For i = 1 To VITALE.cbenef(indicebenef).nbdonneescomp Step 1
                        datedefaux = Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                        If IsDate(datedefaux) = False Then
                            Exit Function
                        End If
                        datedebutfr = CDate(datedefaux)
                        datedefaux = Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 1, 4)
                        If IsDate(datedefaux) = False Then
                            Exit Function
                        End If
                        datefinfr = CDate(datedefaux)
                        If (DateDiff(DateInterval.Day, dateavoir, datedebutfr) <= 0 And DateDiff(DateInterval.Day, dateavoir, datefinfr) >= 0) Then
                            ' Unlike the perdmut branch, the contract comes from the same entry
                            ' whose period matched.
                            nocontratcomp = VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_COMPB2)
                            Exit Function
                        End If
                    Next
                    nocontratcomp = ""
                Else
                    nocontratcomp = ""
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns "O" when complementary rights are open, "N" when they are not, or anciensdroits
    ''' unchanged when no branch assigns a value. For read types 0, 1 and 2 it mirrors nocontratcomp
    ''' but returns a status. Any other read type makes it read the periods packed into the
    ''' beneficiary's flat Fields array.
    ''' </summary>
    Public Function voirdroitscomp(ByVal indicebenef As Integer, ByRef anciensdroits As String, ByVal date_reference_AMO As Date) As String
        Dim hk As Short
        Dim saux As Short
        Dim saux2 As Short
        Dim oki As Boolean
        Dim idbenef As String
        Dim datedefaux As String
        Dim datedebutpermutue As Date
        Dim datefinpermutue As Date
        Dim datedebutfr As Date
        Dim datefinfr As Date
        Dim i As Integer
        Dim caampneant As Boolean

        voirdroitscomp = anciensdroits

        If VITALE_TYPE_LECTURE = 2 Or VITALE_TYPE_LECTURE = 1 Or VITALE_TYPE_LECTURE = 0 Then

            ' A checked CASAME box means rights count as open without looking at any period.
            caampneant = Formsoin.CASAME.CheckState = CheckState.Checked
            If caampneant = True Then
                voirdroitscomp = "O"
                Exit Function
            End If
            ' Special regimes with mutuelle data but no periods count as open.
            If casspecialsansperiode(VITALE.cbenef(indicebenef).nbpermutuelle, VITALE.cbenef(indicebenef).nbmutuelle, VITALE.assure.Fields(VITALE_CODE_REGIME), indicebenef) = True Then
                voirdroitscomp = "O"
                Exit Function
            End If
            'on utilise le contexte de valeur du foyer principal
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                'on lit les périodes de validité de chacune dans les mutuelles
                ' on prend la première
                For saux = 1 To VITALE.cbenef(indicebenef).nbpermutuelle Step 1


                    datedefaux = Mid$(VITALE.cbenef(indicebenef).perdmut(saux).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(saux).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(saux).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    ' An unparseable period date closes rights at once, without trying the
                    ' remaining periods.
                    If IsDate(datedefaux) = False Then
                        voirdroitscomp = "N"
                        Exit Function
                    End If
                    datedebutpermutue = CDate(datedefaux)
                    datedefaux = Mid$(VITALE.cbenef(indicebenef).perdmut(saux).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(saux).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(saux).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If IsDate(datedefaux) = False Then
                        voirdroitscomp = "N"
                        Exit Function
                    End If
                    datefinpermutue = CDate(datedefaux)
                    ' Perdmut periods are tested against the date_reference_AMO argument.
                    If (DateDiff(DateInterval.Day, date_reference_AMO, datedebutpermutue) <= 0 And DateDiff(DateInterval.Day, date_reference_AMO, datefinpermutue) >= 0) = True Then
                        voirdroitscomp = "O"
                        Exit Function
                    End If
                Next

                If oki = True Then Exit Function

                ' No perdmut period covers the reference date.
                voirdroitscomp = "N"

            Else


                If VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then
                    'on lit les périodes de validité de chacune dans les mutuelles
                    ' on prend la première
                    For saux = 1 To VITALE.cbenef(indicebenef).nbdonneescomp Step 1
                        datedefaux = Mid$(VITALE.cbenef(indicebenef).donneescomp(saux).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(saux).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(saux).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                        If IsDate(datedefaux) = False Then
                            voirdroitscomp = "N"
                            Exit Function
                        End If
                        datedebutfr = CDate(datedefaux)
                        datedefaux = Mid$(VITALE.cbenef(indicebenef).donneescomp(saux).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(saux).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(saux).Fields(VITALE_COMPL_FINVALID), 1, 4)
                        If IsDate(datedefaux) = False Then
                            voirdroitscomp = "N"
                            Exit Function
                        End If
                        datefinfr = CDate(datedefaux)
                        ' Complementary data periods are tested against
                        ' ssvfse.date_de_reference_AMC, not the date_reference_AMO argument, so
                        ' this branch depends on that shared value being set before the call.
                        If (DateDiff(DateInterval.Day, ssvfse.date_de_reference_AMC, datedebutfr) <= 0 And DateDiff(DateInterval.Day, ssvfse.date_de_reference_AMC, datefinfr) >= 0) Then
                            voirdroitscomp = "O"
                            Exit Function
                        End If
                    Next
                    voirdroitscomp = "N"

                Else
                    ' No periods of either kind, so rights are closed.
                    voirdroitscomp = "N"

                End If
            End If

        ElseIf VITALE_TYPE_LECTURE = 0 Then

            voirdroitscomp = anciensdroits
        Else
            '%%%%%%RECHERCHE DES AUTRES PERIODES DE DROITS %%%%%%%%%%%%%%%%%%%%%%%%%%%%%%
            'DETERMINE LA PERIODE D'AYANTS DROIT

            saux = Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))
            'saux  = PERIODE D'AYANTS DROIT
            saux = Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 1 + (2 * Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)))))
            ' The field at VITALE_NOMBRE_PERIODES_DROITS_AMO holds the count n of AMO periods,
            ' followed by n start/end pairs. The field right after those pairs holds the count of
            ' the periods scanned below, which is what saux now holds. A zero count, including a
            ' non-numeric field that Val turns into 0, means no rights.
            If saux = 0 Then
                voirdroitscomp = "N"
                Exit Function
            End If
            ''DETERMINE LES PERIODE DE DROITS
            'saux2 = PERIODE DE DROITS
            saux2 = VITALE_NOMBRE_PERIODES_DROITS_AMO + (2 * Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))) + 1 + 1
            ' Steps through start/end pairs. With saux = 3 and saux2 = 16, hk takes 16, 18 and 20,
            ' reading the pairs (16,17), (18,19) and (20,21).
            For hk = saux2 To saux2 + (2 * saux) - 2 Step 2

                idbenef = VITALE.benef(indicebenef).Fields(hk)
                'si nous sommes concerné

                oki = True

                ' A CMU contract on the beneficiary rules out the regime shortcuts below, so only
                ' the period dates can open rights.
                If VITALE.benef(indicebenef).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU Or _
                VITALE.benef(indicebenef).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS Then
                    oki = False
                End If

                ' Quality 06 beneficiaries older than 5844 days (16 years of 365.25 days) also
                ' lose the shortcuts. Age is measured against Now() here, but against
                ' ssvfse.date_de_reference_AMO in casspecialsansperiode. An unparseable birth date
                ' leaves oki True.
                If VB6.Format(VITALE.benef(indicebenef).Fields(VITALE_QUALITE), "00") = "06" Then
                    If IsDate(cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(VITALE_DATE_NAISSANCE))) Then
                        If DateDiff(DateInterval.Day, CDate(cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(VITALE_DATE_NAISSANCE))), Now()) > 5844 Then
                            oki = False
                        End If
                    End If
                End If
                ' None of the tests above depend on hk, so when a shortcut applies, the first pass
                ' returns "O" before any period date is read.
                If oki = True Then
                    Dim regime As String
                    regime = VITALE.benef(indicebenef).Fields(VITALE_CODE_REGIME)
                    ' Under Option Compare Text, regime codes "91" to "96" take no shortcut here
                    ' and fall through to the date test, whereas casspecialsansperiode accepts
                    ' them outright.
                    If regime >= "91" And regime <= "96" Then
                    Else


                        Select Case regime


                            Case "99"
                                Dim centre As String
                                ' Val then Format pads the centre to four digits, so a field
                                ' holding 609 matches "0609".
                                centre = VB6.Format(Val(VITALE.benef(indicebenef).Fields(VITALE_CENTRE_GESTIONNAIRE)), "0000")
                                Select Case centre
                                    Case "0609"
                                        'Regime Minier
                                        voirdroitscomp = "O"
                                        Exit Function
                                    ' Centre 0613 opens rights only for caisse 281 or 441, padded
                                    ' the same way. Any other caisse falls through to the date
                                    ' test.
                                    Case "0613"
                                        'CREPMT
                                        If VB6.Format(Val(VITALE.benef(indicebenef).Fields(VITALE_CAISSE_GESTIONNAIRE)), "000") = "281" Then
                                            'BTP
                                            voirdroitscomp = "O"
                                            Exit Function
                                        ElseIf VB6.Format(Val(VITALE.benef(indicebenef).Fields(VITALE_CAISSE_GESTIONNAIRE)), "000") = "441" Then
                                            'DOM TOM
                                            voirdroitscomp = "O"
                                            Exit Function
                                        End If
                                    Case Else
                                End Select

                            Case Else

                        End Select

                    End If
                End If

                ' A start field shorter than eight characters cannot hold YYYYMMDD and closes
                ' rights immediately, even if a later pair would match.
                If Len(VITALE.benef(indicebenef).Fields(hk)) < 8 Then
                    voirdroitscomp = "N"
                    Exit Function
                End If


                ' Start is Fields(hk) and end is Fields(hk + 1), both rebuilt from YYYYMMDD.
                datedefaux = Mid$(VITALE.benef(indicebenef).Fields(hk), 7, 2) & "/" & Mid$(VITALE.benef(indicebenef).Fields(hk), 5, 2) & "/" & Mid$(VITALE.benef(indicebenef).Fields(hk), 1, 4)
                If IsDate(datedefaux) = False Then
                    voirdroitscomp = "N"
                    Exit Function
                End If
                datedebutpermutue = CDate(datedefaux)
                datedefaux = Mid$(VITALE.benef(indicebenef).Fields(hk + 1), 7, 2) & "/" & Mid$(VITALE.benef(indicebenef).Fields(hk + 1), 5, 2) & "/" & Mid$(VITALE.benef(indicebenef).Fields(hk + 1), 1, 4)
                If IsDate(datedefaux) = False Then
                    voirdroitscomp = "N"
                    Exit Function
                End If

                datefinpermutue = CDate(datedefaux)

                'APPLICATION DU TEST TEMPORELLE
                If (DateDiff(DateInterval.Day, date_reference_AMO, datedebutpermutue) <= 0 And DateDiff(DateInterval.Day, date_reference_AMO, datefinpermutue) >= 0) Then
                    ' The first pair whose inclusive range contains date_reference_AMO opens
                    ' rights.
                    voirdroitscomp = "O"
                    Exit Function
                End If

            Next

            ' Every pair parsed, but none covers the reference date.
            voirdroitscomp = "N"


        End If
    End Function

    ''' <summary>
    ''' True when a beneficiary with mutuelle entries but no per-mutuelle periods belongs to a
    ''' regime whose rights are accepted without dates. These are regimes 91 to 96, or regime 99
    ''' with centre 609, or with centre 613 and caisse 281 or 441. Only regime comes from the
    ''' arguments; quality and birth date are read from VITALE.benef(indb), and centre and caisse
    ''' from VITALE.assure.
    ''' </summary>
    Public Function casspecialsansperiode(ByRef nbpermut As Short, ByRef nbmut As Short, ByRef regime As Object, _
    ByVal indb As Integer) As Boolean

        casspecialsansperiode = False

        ' The guards run in order and each returns False: regime below 91, no mutuelle entries, or
        ' periods present, which the callers check by date instead.
        If regime < 91 Then Exit Function
        If nbmut = 0 Then Exit Function
        If nbpermut > 0 Then Exit Function
        ' A quality 06 beneficiary older than 5844 days at ssvfse.date_de_reference_AMO is
        ' excluded. If the birth date does not parse, the age check is skipped and the regime test
        ' still runs.
        If VB6.Format(VITALE.benef(indb).Fields(VITALE_QUALITE), "00") = "06" Then

            'c'est un ayant droit
            'verifier son age; il doit avoir moins de 16 ans
            If IsDate(cvdatejjmmaaaa(VITALE.benef(indb).Fields(VITALE_DATE_NAISSANCE))) Then

                'si + de 16 ans on deborde sur la gestion de deux mineurs
                If DateDiff(DateInterval.Day, CDate(cvdatejjmmaaaa(VITALE.benef(indb).Fields(VITALE_DATE_NAISSANCE))), ssvfse.date_de_reference_AMO) > 5844 Then
                    Exit Function
                End If
            End If
        End If

        ' Regimes above 96 other than 99 reach Case Else and stay False.
        Select Case regime
            Case 91 To 96
                'gestion des régimes spéciaux
                casspecialsansperiode = True

            Case 99
                'cas de la perte de la carte
                'regime minier 
                If VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 609 Then
                    casspecialsansperiode = True
                End If
                If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = 281 And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 613 Then
                    casspecialsansperiode = True
                End If
                If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = 441 And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 613 Then
                    casspecialsansperiode = True
                End If

            Case Else

        End Select

    End Function

End Module
