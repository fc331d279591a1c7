' Reads and rewrites a beneficiary's complementary-coverage data held in the shared VITALE
' structure. getsituald140 gets a service date from Tauremb.rech_date_AMO, finds the beneficiary's
' percc period covering that date and returns one of its fields, with a fixed code when none
' matches. garantiescomp returns the guarantee string valid on a given date when
' VITALE_TYPE_LECTURE is 2, and otherwise echoes the caller's value. forcecontratcomp writes a
' caller-supplied contract either into a donneescomp record or into mutuelle/perdmut pairs, and
' clears the other kind so both never coexist. Every routine indexes VITALE.cbenef(indicebenef)
' directly, so indicebenef must be a valid beneficiary index.
Option Compare Text

Imports System.Data.OleDb
Imports System.Math
Imports System.ServiceModel
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6



Partial Module vbcartevitale

    ''' <summary>
    ''' Returns Fields(typed + 2) of the first percc period containing the service date, so typed 0
    ''' reads Fields(2) and typed 1 reads Fields(3); with no match it returns "0" for typed 0 and
    ''' "0100" for any other typed.
    ''' </summary>
    Public Function getsituald140(ByVal typed As Short, ByVal indicebenef As Integer, ByVal dernieredate As Object, ByVal forcagesiserie As Short, ByVal datexec As Date) As String

        Dim dateSAL As Date
        Dim dateEXA As Date
        Dim gestionSiserie As Boolean
        ' Series handling is on when forcagesiserie is 1, or when the actserie box is unchecked;
        ' only a checked box without forcing turns it off.
        If forcagesiserie <> 1 Then
            If Formsoin.actserie.CheckState <> CheckState.Checked Then
                gestionSiserie = True
            Else
                gestionSiserie = False
            End If
        Else
            gestionSiserie = True
        End If
        Dim i As Short
        Dim dateservice As Date
        Dim nbpercc As Short
        Dim acte As Short

        ' The return value is only tested against 1 below; for any other value dateservice is
        ' replaced by the current date.
        acte = Tauremb.rech_date_AMO(datexec, Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, vbcartecps.typps, vbcartecps.situcps(vbcartecps.situec).Fields(13), gestionSiserie, dernieredate, dateservice, VITALE.assure.Fields(VITALE_CODE_REGIME))

        ' When no AMO date is returned, the current date is used as the service date.
        If acte <> 1 Then dateservice = Today
        ' With a count of 0 the loop never runs, i stays 1, which exceeds 0, and the fallback
        ' codes are returned.
        nbpercc = VITALE.cbenef(indicebenef).nbpercc

        For i = 1 To nbpercc
            If VITALE.cbenef(indicebenef).percc(i).Fields(0) = "" Then
                dateSAL = "01/01/1800"
            Else
                dateSAL = cvdatejjmmaaaa(VITALE.cbenef(indicebenef).percc(i).Fields(0))
            End If
            ' A stored end of 29 February 1998, a date that does not exist, is rewritten in place
            ' to the 28th before parsing; the change stays in VITALE.
            If VITALE.cbenef(indicebenef).percc(i).Fields(1) = "199802290000" Then VITALE.cbenef(indicebenef).percc(i).Fields(1) = "199802280000"
            If VITALE.cbenef(indicebenef).percc(i).Fields(1) = "" Then
                dateEXA = "31/12/3999"
            Else
                dateEXA = cvdatejjmmaaaa(VITALE.cbenef(indicebenef).percc(i).Fields(1))
            End If
            ' Both bounds are inclusive, so a period ending on the service date still matches.
            If dateSAL <= dateservice And dateEXA >= dateservice Then

                Exit For
            End If
        Next i

        ' After Exit For, i holds the matching index; a loop that runs to the end leaves i at
        ' nbpercc + 1, which is how "no match" is detected.
        If i <= nbpercc Then
            getsituald140 = VITALE.cbenef(indicebenef).percc(i).Fields(typed + 2)
        Else
            If typed = 0 Then
                getsituald140 = "0"
            Else
                getsituald140 = "0100"
            End If
        End If
    End Function

    ''' <summary>
    ''' Scans validity periods oldest index first and returns the guarantees of the first one
    ''' containing dateavoir; an unreadable date aborts with "" at once, even if a later period
    ''' would match.
    ''' </summary>
    Public Function garantiescomp(ByVal indicebenef As Integer, ByRef garanties As Object, ByVal dateavoir As Date) As String
        Dim i As Short
        Dim datesale As String
        Dim dateinitiale As Date
        Dim dateexpi As Date
        Dim nbperdmut As Short
        Dim nbdonneescomp As Short

        garantiescomp = ""

        ' Only read type 2 inspects card data; any other type returns the garanties argument
        ' unchanged.
        If VITALE_TYPE_LECTURE = 2 Then
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                nbperdmut = VITALE.cbenef(indicebenef).nbpermutuelle
                For i = 1 To nbperdmut
                    ' Stored dates start with yyyymmdd and are rebuilt as dd/mm/yyyy, e.g.
                    ' "202401150000" becomes "15/01/2024".
                    datesale = Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    If Not IsDate(datesale) Then Exit Function
                    dateinitiale = datesale
                    datesale = Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If Not IsDate(datesale) Then Exit Function
                    dateexpi = datesale
                    If VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                        ' A non-positive first difference means the period starts on or before
                        ' dateavoir, a non-negative second one that it ends on or after it; e.g.
                        ' dateavoir 10/03/2024 against 01/01/2024–31/12/2024 gives -69 and 296, a
                        ' match.
                        If DateDiff(DateInterval.Day, dateavoir, dateinitiale) <= 0 And DateDiff(DateInterval.Day, dateavoir, dateexpi) >= 0 Then
                            ' Period i is paired with mutuelle i by position, so both arrays must
                            ' stay aligned.
                            garantiescomp = VITALE.cbenef(indicebenef).mutuelle(i).Fields(VITALE_MUT_GARANTIES)
                            Exit Function
                        End If
                    End If
                Next i
                garantiescomp = ""
            Else
                ' Only when there are no perdmut periods are donneescomp records checked; a match
                ' yields a fixed string of nine "O" characters rather than a stored field.
                If VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then
                    nbdonneescomp = VITALE.cbenef(indicebenef).nbdonneescomp
                    For i = 1 To nbdonneescomp

                        datesale = Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                        If Not IsDate(datesale) Then Exit Function
                        dateinitiale = datesale
                        datesale = Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 1, 4)
                        If Not IsDate(datesale) Then Exit Function
                        dateexpi = datesale

                        If DateDiff(DateInterval.Day, dateavoir, dateinitiale) <= 0 And DateDiff(DateInterval.Day, dateavoir, dateexpi) >= 0 Then
                            garantiescomp = "OOOOOOOOO"
                            Exit Function
                        End If
                    Next i
                    garantiescomp = ""
                Else
                    garantiescomp = ""
                End If
            End If
        Else
            garantiescomp = garanties
        End If
    End Function

    ''' <summary>
    ''' Forces the given contract, dates and codes into the beneficiary's complementary data,
    ''' creating records when absent.
    ''' </summary>
    Public Sub forcecontratcomp(ByRef parametresComplementaire As parametresComplementaireStructure, ByVal dateavoir As Date, ByRef compedi As String)
        'le champ parametresComplementaire contient toutes les informations nécessaires à l'initialisation du bénéficiaire  '*******************************************
        ' si le format est 140 :
        'le champ compedi contient le bloc de bytes conservant les autres paramètres de la ligne 30 (pour l'initilaisation des droits complémentaires)            '*******************************************

        Dim nbperdmut As Integer
        Dim ligneTraf As Integer
        Dim datesale As String
        Dim dateinitiale As Date
        Dim dateexpi As Date
        Dim indicebenef As Integer = parametresComplementaire.index_beneficiaire
        Dim contrat As String = parametresComplementaire.contrat

        ' Management mode 2, or a contract longer than 8 characters, uses the donneescomp path;
        ' otherwise the contract is written as an 8-character mutuelle identifier.
        If Strfse.facfse.ident.cc.modegestion = 2 Or Len(parametresComplementaire.contrat) > 8 Then         'en 140 et si plus de 8 caracteres en droits simplifiés
            If VITALE_TYPE_LECTURE = 1 Then
            End If
            ' Mutuelle and period arrays are emptied first so that only donneescomp data remains
            ' for this beneficiary.
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Or VITALE.cbenef(indicebenef).nbmutuelle > 0 Then                          'on se débarrasse des mutuelles
                VITALE.cbenef(indicebenef).nbpermutuelle = 0                                          'pas ou peu de variantes au format 40 mutuelle non radiées
                ReDim VITALE.cbenef(indicebenef).mutuelle(0)
                ReDim VITALE.cbenef(indicebenef).perdmut(0)
                VITALE.cbenef(indicebenef).nbmutuelle = 0                                           'pas ou peu de variantes au format 40 mutuelle non radiées
            End If
            ' inddroitscomp140 picks the record to overwrite; 0 means it found none.
            ligneTraf = inddroitscomp140(indicebenef, VITALE.benef(indicebenef).Fields(VITALE_COMPL_OUVERTURE_DROITS), dateavoir)

            ' With no selected record but existing ones, record 1 is reused; with none at all a
            ' new record is created below.
            If ligneTraf = 0 And VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then ligneTraf = 1

            If VITALE.cbenef(indicebenef).nbdonneescomp = 0 Then                                          'creation du 1er enreg  '**********
                VITALE.cbenef(indicebenef).nbdonneescomp += 1
                ' Arrays are 1-based, so resizing to the new count adds one slot; Fields(11) gives
                ' the 12 fields declared in FieldsCount.
                ReDim Preserve VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp)
                ReDim Preserve VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp).Fields(11)
                VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp).FieldsCount = 12

                ligneTraf = VITALE.cbenef(indicebenef).nbdonneescomp
                VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Type = &H6DS
            Else
            End If

            ' Dates are written as yyyymmdd followed by "0000", the layout garantiescomp parses
            ' back, e.g. 15/01/2024 becomes "202401150000".
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_DEBUTVALID) = VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_FINVALID) = VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")
            ' The contract is trimmed and upper-cased, and adherent, routing and domain are
            ' upper-cased; host and STS code are stored as given.
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_COMPB2) = UCase(RTrim(parametresComplementaire.contrat))
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_ADHERENT) = UCase(parametresComplementaire.noAdherent)
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_ROUTAGE) = UCase(parametresComplementaire.routage)
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_DOMAINE) = UCase(parametresComplementaire.domaine)
            ' The indicator is stored on two digits, e.g. 5 becomes "05".
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_INDICTRT) = VB6.Format(parametresComplementaire.indicateurDeTraitement, "00")
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_IDENTHOTE) = parametresComplementaire.hote
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_AIGUILLAGESTS) = parametresComplementaire.codeSTS
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_TYPSERVSTS) = ""
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_SERVICESSTS) = ""
            'Genère temporairement les nouvelles lignes avant VBCARTEVITALE Version 2.0.5.1
            'compedi est un bloc de la ligne 30 (pour identifer les enregs test et TDP)
            VITALE.cbenef(indicebenef).donneescomp(ligneTraf).Fields(VITALE_COMPL_COMPEDI) = compedi
            'Fin VBCARTEVITALE Version 2.0.5.1

        Else                                                                                                             'en 40 ou droits simplifiés <= 8 caracteres
            ' donneescomp records are dropped so that only mutuelle/perdmut pairs carry
            ' complementary data on this path.
            If VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then              'la cpte des mutuelles complementaires ne peut pas coexister  '**********
                VITALE.cbenef(indicebenef).nbdonneescomp = 0          'avec des mutuelles diu regime obligatoire  '**********
                ReDim VITALE.cbenef(indicebenef).donneescomp(0)                                      'les mutuelles complem remplacent donc les mutuell du reg obli  '**********

            End If
            ' Existing pairs are updated in place; if either array is empty, both are rebuilt from
            ' scratch in the Else branch.
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 And VITALE.cbenef(indicebenef).nbmutuelle > 0 Then '40
                ' With exactly one pair its dates are replaced first, so the check below matches
                ' whenever dateavoir lies inside the new validity range.
                If VITALE.cbenef(indicebenef).nbpermutuelle = 1 And VITALE.cbenef(indicebenef).nbmutuelle = 1 Then
                    VITALE.cbenef(indicebenef).perdmut(1).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
                    VITALE.cbenef(indicebenef).perdmut(1).Fields(VITALE_MUT_FINDROITS) = VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")
                End If
                For nbperdmut = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                    datesale = Mid$(VITALE.cbenef(indicebenef).perdmut(nbperdmut).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(nbperdmut).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(nbperdmut).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    If Not IsDate(datesale) Then Exit Sub
                    dateinitiale = datesale
                    datesale = Mid$(VITALE.cbenef(indicebenef).perdmut(nbperdmut).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(nbperdmut).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(nbperdmut).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If Not IsDate(datesale) Then Exit Sub
                    dateexpi = datesale

                    ' The nbmutuelle test keeps the mutuelle index within the array before the
                    ' period's dates are compared.
                    If VITALE.cbenef(indicebenef).nbmutuelle >= nbperdmut And DateDiff(DateInterval.Day, dateavoir, dateinitiale) <= 0 And DateDiff(DateInterval.Day, dateavoir, dateexpi) >= 0 Then
                        VITALE.cbenef(indicebenef).mutuelle(nbperdmut).Fields(VITALE_MUT_IDENT) = contrat
                        ' A numeric contract is padded to eight digits, e.g. 1234 becomes
                        ' "00001234".
                        VITALE.cbenef(indicebenef).mutuelle(nbperdmut).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(RTrim(parametresComplementaire.contrat)), "00000000")
                        ' Guarantees are forced to eight "O" characters on this path.
                        VITALE.cbenef(indicebenef).mutuelle(nbperdmut).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
                        VITALE.cbenef(indicebenef).mutuelle(nbperdmut).Fields(VITALE_MUT_INDICTRT) = VB6.Format(parametresComplementaire.indicateurDeTraitement, "00")
                        VITALE.cbenef(indicebenef).mutuelle(nbperdmut).Fields(VITALE_MUT_TYPSERVSTS) = ""
                        VITALE.cbenef(indicebenef).mutuelle(nbperdmut).Fields(VITALE_MUT_SERVICESSTS) = ""
                        VITALE.cbenef(indicebenef).mutuelle(nbperdmut).Fields(VITALE_MUT_AIGUILLAGESTS) = parametresComplementaire.codeSTS
                        ' Only the first period containing dateavoir is updated.
                        Exit Sub
                    End If
                Next nbperdmut
                'au cas où la derniere mutuelle soit la bonne dans tous les cas
                VITALE.cbenef(indicebenef).perdmut(1).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
                VITALE.cbenef(indicebenef).perdmut(1).Fields(VITALE_MUT_FINDROITS) = VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")
                ' Reached when no period contains dateavoir: pair 1 receives the new dates and
                ' contract whatever its old dates were, and any other pairs are left unchanged.
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(RTrim(parametresComplementaire.contrat)), "00000000")
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_INDICTRT) = VB6.Format(parametresComplementaire.indicateurDeTraitement, "00")
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_TYPSERVSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_SERVICESSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_AIGUILLAGESTS) = parametresComplementaire.codeSTS
            Else
                ' When only one of the two arrays had entries, both are emptied so the new pair is
                ' built at index 1 in each.
                If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then            '40 non radié mutuelles non référencées
                    VITALE.cbenef(indicebenef).nbpermutuelle = 0
                    ReDim VITALE.cbenef(indicebenef).perdmut(0)
                End If
                If VITALE.cbenef(indicebenef).nbmutuelle > 0 Then               '40 non radié mutuelles non référencées
                    VITALE.cbenef(indicebenef).nbmutuelle = 0
                    ReDim VITALE.cbenef(indicebenef).mutuelle(0)
                End If
                ' After the reset the count is always 1 here, so the new mutuelle goes into slot
                ' 1.
                VITALE.cbenef(indicebenef).nbmutuelle = VITALE.cbenef(indicebenef).nbmutuelle + 1
                ReDim Preserve VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle)
                With VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle)
                    ' The element is replaced with a block built from tbv, then resized to 6
                    ' fields and typed &H6BS before the contract values are written.
                    VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)

                    ReDim Preserve .Fields(5)
                    .FieldsCount = 6
                    .Type = &H6BS

                    .Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(RTrim(parametresComplementaire.contrat)), "00000000")
                    .Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
                    .Fields(VITALE_MUT_INDICTRT) = VB6.Format(parametresComplementaire.indicateurDeTraitement, "00")
                    .Fields(VITALE_MUT_TYPSERVSTS) = ""
                    .Fields(VITALE_MUT_SERVICESSTS) = ""
                    .Fields(VITALE_MUT_AIGUILLAGESTS) = parametresComplementaire.codeSTS
                End With
                VITALE.cbenef(indicebenef).nbpermutuelle = VITALE.cbenef(indicebenef).nbpermutuelle + 1
                ReDim Preserve VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle)
                With VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle)
                    ' Same construction for the period: a block from tbv resized to 2 fields,
                    ' typed &H6CS, then given the start and end dates.
                    VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)

                    ReDim Preserve .Fields(1)
                    .FieldsCount = 2
                    .Type = &H6CS

                    .Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
                    .Fields(VITALE_MUT_FINDROITS) = VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")
                End With
            End If
        End If
    End Sub

End Module
