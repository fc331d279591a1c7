' Answers questions about a beneficiary's complementary rights from the shared VITALE structure:
' the services string and the contract identifier that apply at a given date, and whether rights
' are open ("O") or not ("N"). Every function addresses VITALE.cbenef and VITALE.benef with the
' same beneficiary index. The period-based paths first ask casspecialsansperiode whether the
' beneficiary needs no date test. If it does not, they walk the periods in order, rebuild each
' eight-character year-month-day field as a date and keep the first period whose bounds enclose
' the reference date, both bounds included. voirdroitscomp has a second path, chosen by
' VITALE_TYPE_LECTURE, that reads period counts and dates by position from the benef field list.
Imports Fisigrille
Imports DAO
Imports RecordsetConst
Imports System.Security.AccessControl
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module vbcartevitale

#Region "vitale"

    ''' <summary>
    ''' Returns VITALE_MUT_SERVICESSTS from the mutuelle paired by position with the first period
    ''' covering dateavoir. Returns "" when there are no periods, when none covers the date, or when
    ''' a period date does not parse. dateavoir goes through CDate, so any value CDate accepts
    ''' works, and it is never written back despite ByRef.
    ''' </summary>
    Public Function servicesstscomp(indicebenef As Integer, ByRef dateavoir As Object) As String
        Dim resultat As String
        Dim debutperiode As Date
        Dim finperiode As Date
        Dim texte As String
        Dim j As Short
        Dim nbperiodes As Short
        Dim nbmut As Short
        Dim regime As String
        resultat = ""

        nbperiodes = VITALE.cbenef(indicebenef).nbpermutuelle
        nbmut = VITALE.cbenef(indicebenef).nbmutuelle
        regime = VITALE.assure.Fields(VITALE_CODE_REGIME)

        ' In the special case the first mutuelle record answers whatever the date, so mutuelle(1)
        ' must exist whenever casspecialsansperiode returns True.
        If casspecialsansperiode(nbperiodes, nbmut, regime, indicebenef) Then
            Return VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_SERVICESSTS)
        End If

        If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
            For j = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                ' The field is laid out year-month-day: Mid$ positions 7-8 give the day, 5-6 the
                ' month and 1-4 the year. They are joined as "DD/MM/YYYY", and IsDate and CDate
                ' parse that with the current culture's date settings.
                texte = Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                ' A malformed date ends the whole search instead of skipping the period, so later
                ' periods are never tried and the result stays "".
                If Not IsDate(texte) Then Exit For
                debutperiode = CDate(texte)
                texte = Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_FINDROITS), 1, 4)
                If Not IsDate(texte) Then Exit For
                finperiode = CDate(texte)
                ' Period j is used only when mutuelle j exists to read from. With 3 periods and 2
                ' mutuelles, period 3 can never produce a result.
                If VITALE.cbenef(indicebenef).nbmutuelle >= j Then
                    ' A DateDiff from dateavoir to the start that is <= 0 puts the start on or
                    ' before dateavoir, and the second test puts the end on or after it. A one-day
                    ' period therefore matches a dateavoir equal to that day.
                    If DateDiff(DateInterval.Day, CDate(dateavoir), debutperiode) <= 0 And DateDiff(DateInterval.Day, CDate(dateavoir), finperiode) >= 0 Then
                        ' The first matching period wins, and overlapping periods later in the
                        ' list are ignored.
                        resultat = VITALE.cbenef(indicebenef).mutuelle(j).Fields(VITALE_MUT_SERVICESSTS)
                        Exit For
                    End If
                End If
            Next
            If resultat = "" Then
                resultat = ""
            End If
        End If
        Return resultat
    End Function

    ''' <summary>
    ''' Precedence for the contract identifier is: the AME flag, then the special case, then
    ''' mutuelle periods, then donneescomp records, and "" when nothing applies or matches.
    ''' </summary>
    Public Function nocontratcomp(indicebenef As Short, dateavoir As Date, en_AME As Boolean) As String
        Dim resultat As String
        Dim debutperiode As Date
        Dim finperiode As Date
        Dim texte As String
        Dim j As Short
        Dim nbperiodes As Short
        Dim nbmut As Short
        Dim regime As String
        Dim bouchon As String

        resultat = ""

        bouchon = VITALE.benef(indicebenef).Fields(VITALE_COMPL_MUTUELLE)

        ' AME returns the fixed NO_CONTRAT_AME before any period or regime is examined.
        If en_AME Then
            resultat = NO_CONTRAT_AME
            Return resultat
        End If

        nbperiodes = VITALE.cbenef(indicebenef).nbpermutuelle
        nbmut = VITALE.cbenef(indicebenef).nbmutuelle
        regime = VITALE.assure.Fields(VITALE_CODE_REGIME)

        If casspecialsansperiode(nbperiodes, nbmut, regime, indicebenef) Then
            Return VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_IDENT)
        End If

        ' ajout 24/07/2018: dans le cas d'une ame premiere demande, la date d'avoir droit n'est pas significative,(on prend la date du systeme)
        ' on considere donc la premiere periode de droit lue 
        If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
            ' Uses the same inclusive date test as servicesstscomp, but the identifier always
            ' comes from mutuelle(1). Which period matched only decides whether an identifier is
            ' returned at all.
            For j = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                texte = Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                If Not IsDate(texte) Then Exit For
                debutperiode = CDate(texte)
                texte = Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(j).Fields(VITALE_MUT_FINDROITS), 1, 4)
                If Not IsDate(texte) Then Exit For
                finperiode = CDate(texte)
                ' Unlike servicesstscomp, a single mutuelle is enough here, whatever the period
                ' index.
                If VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                    If DateDiff(DateInterval.Day, dateavoir, debutperiode) <= 0 And DateDiff(DateInterval.Day, dateavoir, finperiode) >= 0 Then
                        resultat = VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_IDENT)
                        Exit For
                    End If
                End If
            Next
            If resultat = "" Then
                resultat = ""
            End If

        ElseIf VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then

            ' Reached only when there are no mutuelle periods. Each donneescomp record carries its
            ' own validity bounds and its own VITALE_COMPL_COMPB2 value, so the matching record,
            ' not the first one, supplies the result.
            For j = 1 To VITALE.cbenef(indicebenef).nbdonneescomp

                texte = Mid$(VITALE.cbenef(indicebenef).donneescomp(j).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(j).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(j).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                ' As above, an unparsable bound stops the scan, so records after it are never
                ' considered.
                If Not IsDate(texte) Then Exit For
                debutperiode = CDate(texte)
                texte = Mid$(VITALE.cbenef(indicebenef).donneescomp(j).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(j).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(j).Fields(VITALE_COMPL_FINVALID), 1, 4)
                If Not IsDate(texte) Then Exit For
                finperiode = CDate(texte)
                If DateDiff(DateInterval.Day, dateavoir, debutperiode) <= 0 And DateDiff(DateInterval.Day, dateavoir, finperiode) >= 0 Then
                    resultat = VITALE.cbenef(indicebenef).donneescomp(j).Fields(VITALE_COMPL_COMPB2)
                    Exit For
                End If
            Next
            If resultat = "" Then
                resultat = ""
            End If
        Else
            resultat = ""
        End If
        Return resultat
    End Function

    ''' <summary>
    ''' Returns "O" when the beneficiary is treated as having open complementary rights at the
    ''' reference date, otherwise "N". Mutuelle periods and the positional branch test
    ''' date_reference_AMO, while donneescomp records test dateReferenceAMC.
    ''' </summary>
    Public Function voirdroitscomp(indicebenef As Integer, date_reference_AMO As Date, en_AME As Boolean, Optional ByVal dateReferenceAMC As Date = Nothing) As String
        Dim i As Short
        Dim resultat As String
        Dim texte As String
        Dim drapou_droit_potentiel_AMC As Boolean
        Dim x As Short
        Dim trouve As Boolean
        Dim debutperiode_comp As Date
        Dim finperiode_comp As Date
        Dim debutperiode_cmp_vitale As Date
        Dim finperiode_cmp_vitale As Date
        Dim nombre_periodes_droits_AMO, nombre_periodes_droits_AMC As Short
        Dim debut_donnees_AMC As Short

        Dim x_deb As Short, x_fin As Short

        ' A Date cannot be null, so Nothing, the zero Date, marks "not supplied" and is replaced
        ' by the module-level date_de_reference_AMC. An explicit zero date from a caller gets the
        ' same substitution.
        If dateReferenceAMC = Nothing Then dateReferenceAMC = date_de_reference_AMC

        resultat = VITALE.benef(indicebenef).Fields(VITALE_COMPL_OUVERTURE_DROITS)
        ' Values 0, 1 and 2 take the structured path through cbenef. Any other value falls to the
        ' positional parse of benef fields in the final Else.
        If VITALE_TYPE_LECTURE = 2 Or VITALE_TYPE_LECTURE = 1 Or VITALE_TYPE_LECTURE = 0 Then
            If en_AME Then
                resultat = "O"
            Else
                ' The special case is treated as open rights without any date check.
                If casspecialsansperiode(VITALE.cbenef(indicebenef).nbpermutuelle, VITALE.cbenef(indicebenef).nbmutuelle, VITALE.assure.Fields(VITALE_CODE_REGIME), indicebenef) Then
                    resultat = "O"
                ElseIf VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                    For i = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                        texte = Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                        ' An unparsable date gives "N" and stops the loop. trouve is still False,
                        ' so the check after the loop also yields "N".
                        If Not IsDate(texte) Then
                            resultat = "N"
                            Exit For
                        End If
                        debutperiode_cmp_vitale = CDate(texte)
                        texte = Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 1, 4)
                        If Not IsDate(texte) Then
                            resultat = "N"
                            Exit For
                        End If
                        finperiode_cmp_vitale = CDate(texte)
                        If DateDiff(DateInterval.Day, date_reference_AMO, debutperiode_cmp_vitale) <= 0 And DateDiff(DateInterval.Day, date_reference_AMO, finperiode_cmp_vitale) >= 0 Then
                            resultat = "O" 'on a trouve une periode qui inclue la date de reference AMO()
                            trouve = True
                            Exit For
                        End If
                    Next
                    ' trouve is set only on a match, so "N" here covers both "no period covers the
                    ' date" and "a bad date stopped the scan".
                    If Not trouve Then resultat = "N"
                ElseIf VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then
                    ' Preset to "N" so that a scan ending with no match stays negative.
                    resultat = "N"

                    For i = 1 To VITALE.cbenef(indicebenef).nbdonneescomp
                        texte = Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                        If Not IsDate(texte) Then
                            resultat = "N"
                            Exit For
                        End If
                        debutperiode_comp = CDate(texte)
                        texte = Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 1, 4)
                        If Not IsDate(texte) Then
                            resultat = "N"
                            Exit For
                        End If
                        finperiode_comp = CDate(texte)
                        ' This branch compares against dateReferenceAMC, the optional argument or
                        ' its module-level default.
                        If DateDiff(DateInterval.Day, dateReferenceAMC, debutperiode_comp) <= 0 And DateDiff(DateInterval.Day, dateReferenceAMC, finperiode_comp) >= 0 Then
                            resultat = "O"
                            Exit For
                        End If
                    Next
                    If resultat <> "O" Then
                        resultat = "N"
                    End If
                Else
                    resultat = "N"
                End If
            End If
        ElseIf VITALE_TYPE_LECTURE = 0 Then
            resultat = resultat 'code marche pas comme arene  ==> recuperer le droit par les bases compl donc a partir du lot
        Else ' a voir a elargir aux mutuelles en mode arene ou a gerer une bd dans le micro
            ' Layout example: if the AMO count is in field N and holds 2, the AMO start/end pairs
            ' fill N+1 to N+4. The AMC count is then field N+5, which is why the index is N + 1 +
            ' 2 × AMO count.
            nombre_periodes_droits_AMO = Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))
            nombre_periodes_droits_AMC = Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 1 + 2 * Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))))
            ' Without AMC periods the answer is "N" at once, and none of the CMU, quality or
            ' regime checks run.
            If nombre_periodes_droits_AMC = 0 Then
                Return "N"
            End If
            ' AMC dates begin one field after the AMC count; in the example above that is field
            ' 16, and with 1 AMC period x runs from 16 to 17, one start/end pair per step.
            debut_donnees_AMC = VITALE_NOMBRE_PERIODES_DROITS_AMO + 2 * Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO)) + 1 + 1
            x_deb = debut_donnees_AMC
            ' With 2 AMC periods, x_fin is debut+3, so x takes debut and debut+2, and each pass
            ' reads the start at x and the end at x+1.
            x_fin = debut_donnees_AMC + 2 * nombre_periodes_droits_AMC - 1
            For x = x_deb To x_fin Step 2
                texte = VITALE.benef(indicebenef).Fields(x)
                ' The flag is reset on every pass, so the CMU and quality checks below are
                ' evaluated again for each period.
                drapou_droit_potentiel_AMC = True 'draporu pas droit potentiel

                ' The two CMU contract numbers clear the flag, so the regime and centre shortcut
                ' below cannot answer "O" for them.
                If VITALE.benef(indicebenef).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU Or VITALE.benef(indicebenef).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS Then 'cmu geree par la mutuelle
                    drapou_droit_potentiel_AMC = False
                End If
                ' For quality "06", a birth date converted by cvdatejjmmaaaa that lies more than
                ' 5844 days before Now also clears the flag. If the birth date does not parse, the
                ' flag is left as it was.
                If VB6.Format(VITALE.benef(indicebenef).Fields(VITALE_QUALITE), "00") = "06" Then
                    If IsDate(cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(VITALE_DATE_NAISSANCE))) Then
                        If DateDiff(DateInterval.Day, CDate(cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(VITALE_DATE_NAISSANCE))), Now) > 5844 Then
                            drapou_droit_potentiel_AMC = False
                        End If
                    End If
                End If
                ' None of these checks depend on x, so when the shortcut below gives "O", it does
                ' so on the first pass, before any period date is inspected.
                If drapou_droit_potentiel_AMC Then 'a voir
                    Select Case VITALE.benef(indicebenef).Fields(VITALE_CODE_REGIME)
                        ' String range: regimes "91" through "96" match here and do nothing, so
                        ' the date test below decides.
                        Case "91" To "96"
                        Case "99"
                            ' Val followed by Format "0000" pads the centre, so a field holding
                            ' "609" gives 609 and then "0609". The caisse check below pads to
                            ' three digits in the same way.
                            If VB6.Format(Val(VITALE.benef(indicebenef).Fields(VITALE_CENTRE_GESTIONNAIRE)), "0000") = "0609" Then
                                resultat = "O"
                                Exit For
                            ElseIf VB6.Format(Val(VITALE.benef(indicebenef).Fields(VITALE_CENTRE_GESTIONNAIRE)), "0000") = "0613" Then
                                If VB6.Format(Val(VITALE.benef(indicebenef).Fields(VITALE_CAISSE_GESTIONNAIRE)), "000") = "281" Then 'mi caisse est cam 281
                                    resultat = "O"
                                    Exit For
                                ElseIf VB6.Format(Val(VITALE.benef(indicebenef).Fields(VITALE_CAISSE_GESTIONNAIRE)), "000") = "441" Then 'mi caisse est le 441
                                    resultat = "O"
                                    Exit For
                                End If
                            End If
                    End Select
                End If
                ' A field shorter than eight characters cannot hold year, month and day, so the
                ' answer is "N" and later periods are not examined.
                If Len(VITALE.benef(indicebenef).Fields(x)) < 8 Then
                    resultat = "N"

                    Exit For
                End If
                texte = Mid$(VITALE.benef(indicebenef).Fields(x), 7, 2) & "/" & Mid$(VITALE.benef(indicebenef).Fields(x), 5, 2) & "/" & Mid$(VITALE.benef(indicebenef).Fields(x), 1, 4)
                If Not IsDate(texte) Then
                    resultat = "N"

                    Exit For
                End If
                debutperiode_cmp_vitale = CDate(texte)
                texte = Mid$(VITALE.benef(indicebenef).Fields(x + 1), 7, 2) & "/" & Mid$(VITALE.benef(indicebenef).Fields(x + 1), 5, 2) & "/" & Mid$(VITALE.benef(indicebenef).Fields(x + 1), 1, 4)
                If Not IsDate(texte) Then
                    resultat = "N"

                    Exit For
                End If
                finperiode_cmp_vitale = CDate(texte)
                ' The period test uses date_reference_AMO, and dateReferenceAMC plays no part in
                ' this branch.
                If DateDiff(DateInterval.Day, date_reference_AMO, debutperiode_cmp_vitale) <= 0 And DateDiff(DateInterval.Day, date_reference_AMO, finperiode_cmp_vitale) >= 0 Then
                    resultat = "O" 'on a trouve une periode qui inclue la date de reference AMO()

                    Exit For
                End If
            Next

            ' Collapses any result other than "O", including the value read from
            ' VITALE_COMPL_OUVERTURE_DROITS, to "N".
            If resultat <> "O" Then resultat = "N"

        End If
        Return resultat
    End Function

#End Region

End Module
