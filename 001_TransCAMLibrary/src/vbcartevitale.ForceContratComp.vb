' Reads and forces complementary-coverage data held in the shared VITALE structure, indexed per
' beneficiary. garantiesComplementaireEnCours reports which guarantees apply at the AMC reference
' date for the beneficiary in the global benec. Depending on VITALE_TYPE_LECTURE, it looks at the
' period/mutuelle blocks or at the complementary-data blocks. forcecontratcomp writes a
' caller-supplied contract into one of those two block families for a given beneficiary, and in
' most cases empties the other, so that later reads see the forced contract. Both routines store
' and read validity dates as text beginning with year, month and day digits.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports structures_publiques_cartevitale
Partial Module vbcartevitale

    ''' <summary>
    ''' Returns "" when nothing covers the reference date or when a stored date can't be parsed. The
    ''' first period containing the date wins, and both of its bounds are inclusive.
    ''' </summary>
    Public Function garantiesComplementaireEnCours() As String
        Dim t As Short
        Dim x As String
        Dim d1 As Date
        Dim d2 As Date

        ' Default result, kept on every early exit caused by an unparsable date.
        garantiesComplementaireEnCours = ""

        Dim prems As Integer
        prems = benec
        Dim temp As String
        ' Read up front but only returned when VITALE_TYPE_LECTURE is not 2.
        temp = VITALE.benef(benec).Fields(VITALE_COMPL_GARANTIES)
        Dim dtref As Date
        dtref = date_de_reference_AMC
        If VITALE_TYPE_LECTURE = 2 Then
            If VITALE.cbenef(prems).nbpermutuelle > 0 Then
                For t = 1 To VITALE.cbenef(prems).nbpermutuelle
                    ' Rebuilds the stored value as day/month/year text: characters 7-8 give the
                    ' day, 5-6 the month and 1-4 the year, so "YYYYMMDD..." becomes "DD/MM/YYYY".
                    ' CDate then interprets that text under the current culture's date settings.
                    x = Mid(VITALE.cbenef(prems).perdmut(t).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid(vITALE.cbenef(prems).perdmut(t).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid(vITALE.cbenef(prems).perdmut(t).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    ' One bad date ends the whole search with "", even if a later period would
                    ' have matched.
                    If Not IsDate(x) Then Exit Function
                    d1 = CDate(x)
                    x = Mid(vITALE.cbenef(prems).perdmut(t).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid(vITALE.cbenef(prems).perdmut(t).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid(vITALE.cbenef(prems).perdmut(t).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If Not IsDate(x) Then Exit Function
                    d2 = CDate(x)
                    ' DateDiff(dtref, d1) <= 0 means d1 is on or before dtref, and DateDiff(dtref,
                    ' d2) >= 0 means d2 is on or after it, so a period ending on the reference day
                    ' still counts. The guarantees are taken from the mutuelle at the same index t
                    ' as the period.
                    If VITALE.cbenef(prems).nbmutuelle > 0 And DateDiff(DateInterval.Day, dtref, d1) <= 0 And DateDiff(DateInterval.Day, dtref, d2) >= 0 Then
                        garantiesComplementaireEnCours = vITALE.cbenef(prems).mutuelle(t).Fields(VITALE_MUT_GARANTIES)
                        Exit Function
                    End If
                Next

                ' Reached when no period covers the reference date.
                garantiesComplementaireEnCours = ""
            ElseIf VITALE.cbenef(prems).nbdonneescomp > 0 Then
                ' Only consulted when the beneficiary has no period blocks at all.
                For t = 1 To vITALE.cbenef(prems).nbdonneescomp
                    x = Mid(vITALE.cbenef(prems).donneescomp(t).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid(vITALE.cbenef(prems).donneescomp(t).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid(vITALE.cbenef(prems).donneescomp(t).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                    If Not IsDate(x) Then Exit Function
                    d1 = CDate(x)
                    x = Mid(vITALE.cbenef(prems).donneescomp(t).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid(vITALE.cbenef(prems).donneescomp(t).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid(vITALE.cbenef(prems).donneescomp(t).Fields(VITALE_COMPL_FINVALID), 1, 4)
                    If Not IsDate(x) Then Exit Function
                    d2 = CDate(x)
                    If DateDiff(DateInterval.Day, dtref, d1) <= 0 And DateDiff(DateInterval.Day, dtref, d2) >= 0 Then
                        ' Complementary-data blocks give no guarantee string here, so a covering
                        ' block yields a fixed string of nine "O" characters.
                        garantiesComplementaireEnCours = "OOOOOOOOO" 'On ferme on a un droit en cours mais aucune donnée récupérable dans VITALE
                        Exit Function
                    End If
                Next
                garantiesComplementaireEnCours = ""
            Else
                garantiesComplementaireEnCours = "" 'Si pas droit en cours alors on met ""
            End If

        Else
            ' Other reading modes use the guarantees field of the beneficiary record directly.
            garantiesComplementaireEnCours = temp
        End If

    End Function

    ''' <summary>
    ''' Forces the contract described by parametresComplementaire onto beneficiary
    ''' index_beneficiaire. dateavoir is the date whose covering period should receive the contract,
    ''' and compedi is only copied on the complementary-data path. VITALE is modified in place and
    ''' nothing is returned.
    ''' </summary>
    Public Sub forcecontratcomp(ByRef parametresComplementaire As parametresComplementaireStructure, ByVal dateavoir As Date, ByRef compedi As String)
        Dim t As Integer
        Dim te As String
        Dim d1 As Date
        Dim d2 As Date


        Dim j As Integer
        Dim ident As String

        j = parametresComplementaire.index_beneficiaire
        ident = parametresComplementaire.contrat

        ' Contract identifiers longer than 8 characters, or management mode 2, go into a
        ' complementary-data block (type 109). Everything else goes into a mutuelle block (type
        ' 107) paired with a period block (type 108).
        If facfse.ident.cc.modegestion = 2 Or Len(parametresComplementaire.contrat) > 8 Then
            ' With reading mode 0 nothing is changed at all, not even the clearing below.
            If VITALE_TYPE_LECTURE = 0 Then
                Exit Sub
            End If

            'S'il y avait un contrat complementaire eop sup à 8 caractere car dans certains cas les
            'm travaux de la date et ...
            If VITALE.cbenef(j).nbpermutuelle > 0 Or VITALE.cbenef(j).nbmutuelle > 0 Then
                ' Empties the mutuelle and period families so that only the complementary-data
                ' block describes the contract afterward; the arrays are reset to a single slot 0.
                VITALE.cbenef(j).nbpermutuelle = 0
                ReDim VITALE.cbenef(j).mutuelle(0)
                ReDim VITALE.cbenef(j).perdmut(0)
                VITALE.cbenef(j).nbmutuelle = 0
            End If

            ' Picks which existing complementary-data block to overwrite, falling back to block 1
            ' when inddroitscomp140 returns 0 but blocks exist.
            t = inddroitscomp140(j, dateavoir)
            If t = 0 And VITALE.cbenef(j).nbdonneescomp > 0 Then t = 1

            'Ici on rempli un bloc de données complementaires
            If VITALE.cbenef(j).nbdonneescomp = 0 Then
                ' With no block yet, one is appended at index 1 (slot 0 stays unused, as in the
                ' other arrays) and given 12 fields, indices 0 to 11.
                VITALE.cbenef(j).nbdonneescomp = VITALE.cbenef(j).nbdonneescomp + 1

                ReDim Preserve VITALE.cbenef(j).donneescomp(VITALE.cbenef(j).nbdonneescomp)
                ReDim Preserve VITALE.cbenef(j).donneescomp(VITALE.cbenef(j).nbdonneescomp).Fields(11)
                VITALE.cbenef(j).donneescomp(VITALE.cbenef(j).nbdonneescomp).FieldsCount = 12

                ' t must point at the new block, since inddroitscomp140 may have returned 0.
                t = VITALE.cbenef(j).nbdonneescomp
                VITALE.cbenef(j).donneescomp(t).Type = 109
            End If
            ' Dates are written so their first eight characters are year, month and day, the
            ' layout that garantiesComplementaireEnCours slices back.
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_DEBUTVALID) = VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_FINVALID) = VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")
            ' Trailing spaces are trimmed and letters upper-cased, and the full length is kept,
            ' unlike the eight-digit padding used for mutuelle blocks.
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_COMPB2) = UCase(RTrim(parametresComplementaire.contrat))
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_ADHERENT) = UCase(parametresComplementaire.noAdherent)
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_ROUTAGE) = UCase(parametresComplementaire.routage)
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_DOMAINE) = UCase(parametresComplementaire.domaine)
            ' Two-digit indicator: for example, 5 becomes "05".
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_INDICTRT) = VB6.Format(parametresComplementaire.indicateurDeTraitement, "00")
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_IDENTHOTE) = parametresComplementaire.hote
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_AIGUILLAGESTS) = parametresComplementaire.codeSTS
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_TYPSERVSTS) = ""
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_SERVICESSTS) = ""
            ' compedi is passed ByRef but is only read here.
            VITALE.cbenef(j).donneescomp(t).Fields(VITALE_COMPL_COMPEDI) = compedi

            'Fin Forcage contrat sup a 8 caractères

            Exit Sub

        Else
            ' On the mutuelle path any complementary-data blocks are discarded, mirroring the
            ' clearing done on the other path.
            If VITALE.cbenef(j).nbdonneescomp > 0 Then
                VITALE.cbenef(j).nbdonneescomp = 0
                ReDim VITALE.cbenef(j).donneescomp(0)
            End If
        End If

        ' Existing blocks are reused only when both periods and mutuelles are present; otherwise
        ' both families are rebuilt from scratch below.
        If VITALE.cbenef(j).nbpermutuelle > 0 And VITALE.cbenef(j).nbmutuelle > 0 Then
            ' With exactly one period and one mutuelle, the period is first reset to the forced
            ' validity, so the loop matches it whenever dateavoir lies in that range.
            If VITALE.cbenef(j).nbpermutuelle = 1 And VITALE.cbenef(j).nbmutuelle = 1 Then
                VITALE.cbenef(j).perdmut(1).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
                VITALE.cbenef(j).perdmut(1).Fields(VITALE_MUT_FINDROITS) = VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")
            End If

            For t = 1 To VITALE.cbenef(j).nbpermutuelle

                te = Mid(vITALE.cbenef(j).perdmut(t).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid(vITALE.cbenef(j).perdmut(t).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid(vITALE.cbenef(j).perdmut(t).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                ' An unparsable stored date stops the routine with nothing forced, which also
                ' skips the fallback after the loop.
                If Not IsDate(te) Then Exit Sub
                d1 = CDate(te)

                te = Mid(vITALE.cbenef(j).perdmut(t).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid(vITALE.cbenef(j).perdmut(t).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid(vITALE.cbenef(j).perdmut(t).Fields(VITALE_MUT_FINDROITS), 1, 4)
                If Not IsDate(te) Then Exit Sub
                d2 = CDate(te)

                ' Same inclusive containment test as in garantiesComplementaireEnCours, but
                ' against dateavoir. The check nbmutuelle >= t ensures a mutuelle exists at the
                ' period's index.
                If VITALE.cbenef(j).nbmutuelle >= t And DateDiff(DateInterval.Day, dateavoir, d1) <= 0 And DateDiff(DateInterval.Day, dateavoir, d2) >= 0 Then
                    ' The next line replaces this value with the padded contract.
                    VITALE.cbenef(j).mutuelle(t).Fields(VITALE_MUT_IDENT) = ident
                    'ajout d'une mutuelle complementaire si methode de l'organisme
                    VITALE.cbenef(j).mutuelle(t).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(RTrim(parametresComplementaire.contrat)), "00000000")
                    ' The guarantee string is forced to eight "O" characters.
                    VITALE.cbenef(j).mutuelle(t).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
                    VITALE.cbenef(j).mutuelle(t).Fields(VITALE_MUT_INDICTRT) = VB6.Format(parametresComplementaire.indicateurDeTraitement, "00")
                    VITALE.cbenef(j).mutuelle(t).Fields(VITALE_MUT_TYPSERVSTS) = ""
                    VITALE.cbenef(j).mutuelle(t).Fields(VITALE_MUT_SERVICESSTS) = ""
                    VITALE.cbenef(j).mutuelle(t).Fields(VITALE_MUT_AIGUILLAGESTS) = parametresComplementaire.codeSTS

                    Exit Sub
                End If
            Next
            ' No period covered dateavoir, so the first period and the first mutuelle are
            ' overwritten with the forced contract regardless of their previous dates.
            VITALE.cbenef(j).perdmut(1).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
            VITALE.cbenef(j).perdmut(1).Fields(VITALE_MUT_FINDROITS) = VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")
            ' A numeric contract is left-padded with zeros to eight digits: for example, "1234"
            ' becomes "00001234".
            VITALE.cbenef(j).mutuelle(1).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(RTrim(parametresComplementaire.contrat)), "00000000")
            VITALE.cbenef(j).mutuelle(1).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
            VITALE.cbenef(j).mutuelle(1).Fields(VITALE_MUT_INDICTRT) = VB6.Format(parametresComplementaire.indicateurDeTraitement, "00")
            VITALE.cbenef(j).mutuelle(1).Fields(VITALE_MUT_TYPSERVSTS) = ""
            VITALE.cbenef(j).mutuelle(1).Fields(VITALE_MUT_SERVICESSTS) = ""
            VITALE.cbenef(j).mutuelle(1).Fields(VITALE_MUT_AIGUILLAGESTS) = parametresComplementaire.codeSTS

        Else
            ' Either family alone is incomplete, so both are cleared before one matching pair is
            ' built.
            If VITALE.cbenef(j).nbpermutuelle > 0 Then
                VITALE.cbenef(j).nbpermutuelle = 0
                ReDim VITALE.cbenef(j).perdmut(0)
            End If

            If VITALE.cbenef(j).nbmutuelle > 0 Then
                VITALE.cbenef(j).nbmutuelle = 0
                ReDim VITALE.cbenef(j).mutuelle(0)
            End If

            'Ici on rempli un bloc de données complementaires
            VITALE.cbenef(j).nbmutuelle = VITALE.cbenef(j).nbmutuelle + 1
            ReDim Preserve VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle)
            ' The new block is first initialized from tbv through InterfaceSSV.SSVBuffer2Bloc. Its
            ' Fields array is then resized with Preserve to six entries (0 to 5), and its type is
            ' set to 107.
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
            ReDim Preserve VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).Fields(5)
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).FieldsCount = 6
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).Type = 107
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(RTrim(parametresComplementaire.contrat)), "00000000")
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).Fields(VITALE_MUT_INDICTRT) = VB6.Format(parametresComplementaire.indicateurDeTraitement, "00")
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).Fields(VITALE_MUT_TYPSERVSTS) = ""
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = ""
            VITALE.cbenef(j).mutuelle(VITALE.cbenef(j).nbmutuelle).Fields(VITALE_MUT_AIGUILLAGESTS) = parametresComplementaire.codeSTS

            ' The period block is built the same way, with two fields (start and end) and type
            ' 108. Mutuelle 1 and period 1 therefore line up by index, which is how the reading
            ' code pairs them.
            VITALE.cbenef(j).nbpermutuelle = VITALE.cbenef(j).nbpermutuelle + 1
            ReDim Preserve VITALE.cbenef(j).perdmut(VITALE.cbenef(j).nbpermutuelle)
            VITALE.cbenef(j).perdmut(VITALE.cbenef(j).nbpermutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
            ReDim Preserve VITALE.cbenef(j).perdmut(VITALE.cbenef(j).nbpermutuelle).Fields(1)
            VITALE.cbenef(j).perdmut(VITALE.cbenef(j).nbpermutuelle).FieldsCount = 2
            VITALE.cbenef(j).perdmut(VITALE.cbenef(j).nbpermutuelle).Type = 108
            VITALE.cbenef(j).perdmut(VITALE.cbenef(j).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(parametresComplementaire.debutValidite, "yyyymmdd0000")
            VITALE.cbenef(j).perdmut(VITALE.cbenef(j).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) = VB6.Format(parametresComplementaire.finValidite, "yyyymmdd0000")

        End If

    End Sub

End Module
