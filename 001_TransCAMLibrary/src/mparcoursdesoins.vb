' Decides, for the invoice held in shared state (facfse, saisiefse, vitale, situcps, prescont),
' whether the patient and the acts fall under the care pathway rules, which pathway choices to
' offer, and how to set the pathway flags and the out-of-pathway amount on each act.
' getListeParcours and gere_top_parcours run the same chain of gates (patientconcerne,
' acteconcerne through prestaconcernee, ps_concerne_parcours, conditionurgence, condaccesdirect)
' on the same global state. The captions shown in the list are turned back into a ParcoursDeSoin
' value by get_parcours_de_soins, so the caption constants and that Select must change together.
' Every lookup goes through the shared DAO database bdd with SQL built by concatenation, and text
' values are quoted through sqlchaine. benec and situec must point at the current beneficiary and
' situation before most calls, and determineplafondmtm must set plafondmtm before
' calculmtmhorsparcours reaches its capped branch.
Imports DAO
Imports LordeRia
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module mparcoursdesoins

    ''' <summary>
    ''' Display captions for the pathway list. Apart from PCS_ACHOISIR and PCS_NON_CONCERNE, each
    ''' caption ends with the same letter that gere_top_parcours writes into facfse.ident.IPS for
    ''' that choice. PCS_ARMEE and PCS_ORIENTE_AUTRE both end in "M" but differ in their text, so
    ''' get_parcours_de_soins can still tell them apart.
    ''' </summary>
    Public Const PCS_ACHOISIR As String = "Indiquez la situation du patient"
    Public Const PCS_TRAITANT As String = "Médecin traitant - T"
    ''' <summary>
    ''' The only entry getListeParcours returns when one of its exclusion gates fires;
    ''' get_parcours_de_soins maps it to choixnonconcerne.
    ''' </summary>
    Public Const PCS_NON_CONCERNE As String = "...(non concerné)"
    Public Const PCS_URGENCE As String = "Urgence - U"
    Public Const PCS_HORS_PARCOURS As String = "Hors parcours - S"
    Public Const PCS_NOUVEAU As String = "Nouveau Médecin traitant - N"
    Public Const PCS_HORS_ACCES As String = "Hors Accès direct spécifique - S"
    Public Const PCS_ACCES_DIRECT As String = "Accès direct spécifique - D"
    Public Const PCS_ARMEE As String = "Orienté par médecin des armées - M"
    Public Const PCS_HORS_RESIDENCE As String = "Hors résidence - H"
    Public Const PCS_REMPLACE As String = "Médecin traitant remplacé - R"
    Public Const PCS_SOUS_MEDICALISEE As String = "Installé en zone sous-médicalisée - B"
    Public Const PCS_ORIENTE_MT As String = "Orienté par médecin traitant - O"
    Public Const PCS_GENE_NOUVEAU As String = "Généraliste récemment installé - J"
    Public Const PCS_ORIENTE_AUTRE As String = "Orienté par autre médecin que traitant - M"

    ''' <summary>
    ''' Maps a caption back to its enum value by exact comparison with the constants above. Any
    ''' other text, including an empty string or a caption that differs by one space, gives
    ''' nonDefini. calculmtmhorsparcours also passes the parcours column of table T14 through here,
    ''' so that column has to hold these same captions for its rows to match.
    ''' </summary>
    Public Function get_parcours_de_soins(ByVal caption_mt As String) As ParcoursDeSoin
        Select Case caption_mt
            Case PCS_REMPLACE
                Return ParcoursDeSoin.medecintraitantsubstitution
            Case PCS_TRAITANT
                Return ParcoursDeSoin.medecinTraitant
            Case PCS_URGENCE
                Return ParcoursDeSoin.choixurgence
            Case PCS_ACCES_DIRECT
                Return ParcoursDeSoin.accesdirect
            Case PCS_NON_CONCERNE
                Return ParcoursDeSoin.choixnonconcerne
            Case PCS_ORIENTE_AUTRE
                Return ParcoursDeSoin.orienteautre
            Case PCS_ORIENTE_MT
                Return ParcoursDeSoin.orienteparmt
            Case PCS_HORS_RESIDENCE
                Return ParcoursDeSoin.horsresidence
            Case PCS_ARMEE
                Return ParcoursDeSoin.medecindesarmees
            Case PCS_NOUVEAU
                Return ParcoursDeSoin.nouveautraitant
            Case PCS_HORS_PARCOURS
                Return ParcoursDeSoin.horsparcours
            Case PCS_HORS_ACCES
                Return ParcoursDeSoin.horsaccesdirect
            Case PCS_SOUS_MEDICALISEE
                Return ParcoursDeSoin.sousMedicalisee
            Case PCS_GENE_NOUVEAU
                Return ParcoursDeSoin.generalisteNouvellementInstalle
            ' The prompt caption is mapped to nonDefini, the same value as the Case Else.
            ' gere_top_parcours does not report a failure for nonDefini.
            Case PCS_ACHOISIR
                Return ParcoursDeSoin.nonDefini
            Case Else
                Return ParcoursDeSoin.nonDefini
        End Select
    End Function
    ''' <summary>
    ''' Returns False only in two cases: no A0T2 row matches all the criteria, or the act held in
    ''' prescont equals presta and the prescont flag chosen by qd ("A" da, "B" daed, "M" dm, "C"
    ''' dmde) is False. Every other path returns True, including a matching row with a qd outside
    ''' those four letters.
    ''' </summary>
    Function okdepassementDADM(ByRef qd As Object, ByRef specia As Object, ByRef conv As Object, ByVal optcoord As String, ByRef encmu As Object, ByVal declamt As Boolean, ByRef IPS As Object, ByRef presta As String) As Boolean
        Dim rs As Recordset
        Dim sql As String
        Dim specia2 As String

        'deb des conditions
        If optcoord <> "O" And optcoord <> "C" Then
            optcoord = "N"
        Else
            optcoord = "O"
        End If
        specia2 = specia
        ' CShort throws if conv is not numeric or falls outside the Short range, so the caller
        ' must pass a valid convention number.
        Dim nconv As Short = CShort(conv)

        Dim ips2 As String = IPS
        Dim coord As String = optcoord

        ' Specialties 22 and 23 are looked up under the same code as specialty 01, in both the
        ' specialite and nonspecialite tests.
        If specia2 = "22" Or specia2 = "23" Then
            specia2 = "01"
        End If

        ' specialite=0 rows apply to every specialty, and nonspecialite rules out one specialty.
        ' CDbl throws on a non-numeric specialty. Example: conv "2", optcoord "C", specia "23"
        ' gives convention=2 and coord='O' AND (specialite=0 OR specialite=01) and
        ' nonspecialite<>1. declamt is concatenated as VB's Boolean text, and encmu goes through
        ' truec.
        sql = "select * from A0T2 where convention=" & Trim$(Str(nconv)) & " and coord='" & coord & "' AND (specialite=0 OR specialite=" & Trim$(specia2) & ") and nonspecialite<>" & Trim$(Str(CDbl(specia2))) & " and qd='" & sqlchaine(qd) & "' and cmuc=" & truec(encmu) & " and ips='" & sqlchaine(ips2) & "' and declamt=" & declamt

        rs = bdd.OpenRecordset(sql, RecordsetTypeEnum.dbOpenSnapshot)

        ' A snapshot that has both EOF and BOF set is empty, so no row allows the fee excess.
        If rs.EOF And rs.BOF Then
            rs.Close()
            rs = Nothing
            Return False
        Else
            ' The per-prescription flags are consulted only when the act being checked is the one
            ' currently held in prescont.
            If prescont.presta_Renamed = presta Then
                Select Case qd
                    Case "A"
                        If prescont.da = False Then
                            rs.Close()
                            rs = Nothing
                            Return False

                        Else
                            rs.Close()
                            rs = Nothing
                            Return True

                        End If

                    Case "B"
                        If prescont.daed = False Then
                            rs.Close()
                            rs = Nothing
                            Return False

                        Else
                            rs.Close()
                            rs = Nothing
                            Return True

                        End If

                    Case "M"
                        If prescont.dm = False Then
                            rs.Close()
                            rs = Nothing
                            Return False

                        Else
                            rs.Close()
                            rs = Nothing
                            Return True

                        End If

                    Case "C"
                        If prescont.dmde = False Then
                            rs.Close()
                            rs = Nothing
                            Return False

                        Else
                            rs.Close()
                            rs = Nothing
                            Return True

                        End If
                End Select
            End If

        End If

        ' Reached when the act differs from prescont's act or qd is not one of the four letters; a
        ' matching row alone is then enough.
        rs.Close()
        rs = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Returns True when T17BIS has no coordination rule for the act, or when the rule exists and
    ''' does not exclude this pathway letter. Returns False when the rule's encmu or horscmu flag is
    ''' off, or when the pathway letter appears in the rule's parcours string. A MCS act with
    ''' pathway "H" is refused first for the specialty and status values tested in situcps.
    ''' </summary>
    Function okmajorationcoord(ByVal convention As String, ByVal optioncoord As String, ByVal topcmu As Boolean, ByVal utilise_acs As Boolean, ByVal parcours As String, ByVal presta As String) As Boolean

        Dim sql As String
        Dim i As Short
        Dim parcours2 As String
        Dim rs As Recordset
        'deb des conditions

        If presta = "MCS" And parcours = "H" And (situcps(situec).Fields(13) = 1 Or situcps(situec).Fields(12) = 22 Or situcps(situec).Fields(12) = 23) Then Return False

        ' Val turns a non-numeric convention into 0. The coordination option is read the same way
        ' as in okdepassementDADM: "O" or "C" selects coord=true.
        If optioncoord = "O" Or optioncoord = "C" Then
            sql = "select * from T17BIS where convention=" & Trim$(Val(convention)) & " and coord=" & "true" & " and acte='" & sqlchaine(presta) & "'"
        Else
            sql = "select * from T17BIS where convention=" & Trim$(Val(convention)) & " and coord=" & "false" & " and acte='" & sqlchaine(presta) & "'"
        End If

        ' CMU, ACS, or an out-of-pathway "S" invoice with tpcomp "O" and one specific
        ' complementary contract code all select the encmu rows. Every other case selects the
        ' horscmu rows. The same three-way test is repeated below and must stay identical.
        If topcmu = True Or utilise_acs Or (parcours = "S" And facfse.ident.tpcomp = "O" And Trim(facfse.ident.cc.contrat) = "75500017") Then
            'pas de test pour patients cmu ou ald (il ne peuvent faire objet que d'amo, d'amc, ou de micoss, donc meme remises)
            sql = sql & " and encmu=true"
        Else
            sql = sql & " and horscmu=true"
        End If

        rs = bdd.OpenRecordset(sql, RecordsetTypeEnum.dbOpenSnapshot)

        ' No rule row means the coordination majoration applies with no further restriction.
        If rs.EOF And rs.BOF Then
            'pas de majo coord pour ces acte-coord
            Okmajorationcoord = True
            rs.Close()
            rs = Nothing
            Exit Function

        End If

        'troisieme condition : encmu idepdt du parcours de soin
        'on consulte une zone texte et pas un champ bool pour ne pas avoir de pb en cas d'acces direct ou traitant autre

        If topcmu = True Or (utilise_acs = True Or (parcours = "S" And facfse.ident.tpcomp = "O" And Trim(facfse.ident.cc.contrat) = "75500017")) Then
            ' Reads only the first row returned and checks the flag that matches the population
            ' chosen above; a false flag refuses the majoration.
            If Not CBool(rs.Fields("encmu").Value) Then
                Okmajorationcoord = False
                rs.Close()
                rs = Nothing
                Exit Function
            End If
        Else
            If Not CBool(rs.Fields("horscmu").Value) Then
                Okmajorationcoord = False
                rs.Close()
                rs = Nothing
                Exit Function
            End If
        End If

        ' With no pathway letter, an MCC act for a beneficiary who has not reached 16 years at
        ' date_de_reference_AMO is accepted, and so are MCG and MCS. Example: 16 years added to
        ' the birth date still lands after the reference date, so the patient is under 16 and the
        ' function returns True. The birth date goes through cvdatejjmmaaaa before CDate.
        If parcours = " " Or parcours = "" Then
            If Trim(presta) = "MCC" AndAlso IsDate(cvdatejjmmaaaa(vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE))) AndAlso IsDate(facfse.ident.datfse) AndAlso DateAndTime.DateAdd(DateInterval.Year, 16, CDate(cvdatejjmmaaaa(vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE)))) > date_de_reference_AMO Then

                rs.Close()
                rs = Nothing
                Return True
            Else
                If Trim(presta) = "MCG" Or Trim(presta) = "MCS" Then

                    rs.Close()
                    rs = Nothing
                    Return True
                End If
            End If
        End If




        ' parcours2 lists the pathway letters that are refused. Example: parcours2 "SH" with
        ' parcours "H" matches at i=2 and returns False, while parcours "T" finds no match and
        ' returns True. An empty pathway never equals a single character, so it passes unless the
        ' string holds a space. The recordset is closed before the loop, so the early exit inside
        ' it leaves nothing open.
        parcours2 = accesbd32.videsinull(rs.Fields("parcours"))

        rs.Close()
        rs = Nothing

        For i = 1 To Len(parcours2)
            If parcours = Mid(parcours2, i, 1) Then
                Okmajorationcoord = False
                Exit Function
            End If
        Next
        Return True

    End Function


    ''' <summary>
    ''' An act code missing from the prestations table counts as not subject. A known code is
    ''' subject unless its nonsoumisemtm flag is set.
    ''' </summary>
    Function prestationsoumisemtm(ByRef acte As Object) As Boolean

        prestationsoumisemtm = False

        Dim strsql As String = "select * from prestations where code='" & sqlchaine(Trim$(acte)) & "'"
        Dim rs As DAO.Recordset = bdd.OpenRecordset(strsql, RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
            prestationsoumisemtm = False
        Else
            prestationsoumisemtm = Not rs.Fields("nonsoumisemtm").Value
        End If

        rs.Close()
        rs = Nothing

    End Function


    ''' <summary>
    ''' Writes the out-of-pathway amount into facfse.prest(...).mtm for one act: ind1 selects the
    ''' entry in saisiefse, and ind2 selects the act through its prestfac index. The return value is
    ''' set to 0 at the start and never changed, so callers must read mtm instead. Nothing is
    ''' charged unless modulationtaux is set; gere_top_parcours sets it to True only for the
    ''' out-of-pathway choices.
    ''' </summary>
    Public Function calculmtmhorsparcours(ByRef ind1 As Integer, ByRef ind2 As Integer) As Integer
        'calcul du mtm hors parcours
        Dim plafond As Double

        Dim sqlmtm1 As String

        Dim rsmtm1 As DAO.Recordset

        Dim opt As String
        calculmtmhorsparcours = 0

        ' A blank topMT is compared as "N" against T14's topMT column.
        If Trim(facfse.ident.topMT) = "" Then opt = "N" Else opt = facfse.ident.topMT

        ' Cleared first, so any act that fails a condition, or that matches no T14 row, ends with
        ' mtm 0.
        facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = 0

        ' Amount-free insurance situations (tpamo, maternity, ALD, accident) leave mtm at 0.
        ' Because tpamo is already required to be different from "O" here, the ACS clause cannot
        ' exclude anything further.
        If facfse.ident.tpamo <> "O" And facfse.ident.matfse <> "O" And saisiefse(ind1).ald <> "O" And facfse.ident.acctfse <> "O" And Not (facfse.ident.ACS And facfse.ident.tpamo = "O") Then

            ' DateDiff in days from the entry date to the first cutoff date is zero or less when
            ' the act is dated on or after that cutoff.
            If DateAndTime.DateDiff(DateInterval.Day, CDate(saisiefse(ind1).datesaisie), CDate("01/01/2006")) <= 0 Then
                If facfse.ident.modulationtaux = True Then
                    sqlmtm1 = "select * from T14"

                    ' Every T14 row is scanned, and each row that passes all the filters writes
                    ' mtm again, so the last matching row in table order decides the amount.
                    rsmtm1 = bdd.OpenRecordset(sqlmtm1, RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbSeeChanges)

                    Do While Not rsmtm1.EOF
                        ' Rows are filtered by insurance nature: accident "T", maternity "A",
                        ' otherwise "M". The outer test has already excluded accident and
                        ' maternity, so only "M" rows can pass here.
                        If (((facfse.ident.acctfse = "O") And (rsmtm1.Fields.Item("natureassu").Value = "T")) Or ((facfse.ident.matfse = "O") And (rsmtm1.Fields.Item("natureassu").Value = "A"))) Or (((facfse.ident.matfse <> "O") And (facfse.ident.acctfse <> "O")) And (rsmtm1.Fields.Item("natureassu").Value = "M")) Then

                            ' Regime and caisse values of 0 in T14 act as wildcards; other values
                            ' must equal the numeric value of the card's field.
                            If ((rsmtm1.Fields.Item("regime").Value = 0) Or (rsmtm1.Fields.Item("regime").Value = Val(vitale.assure.Fields(VITALE_CODE_REGIME)))) Then

                                If ((rsmtm1.Fields.Item("caisse").Value = 0) Or (rsmtm1.Fields.Item("caisse").Value = Val(vitale.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)))) Then


                                    ' A row matches in one of three ways. A blank Prestation
                                    ' matches any act, whatever its justification, pathway or
                                    ' topMT. "T141" matches a CCAM act or an act that
                                    ' prestationsoumisemtm reports as subject. An exact act code
                                    ' matches only if justifexo, parcours (through
                                    ' get_parcours_de_soins) and topMT are each blank or equal to
                                    ' the invoice's value.
                                    If ((accesbd32.videsinull(rsmtm1.Fields.Item("Prestation")) = "") Or ((accesbd32.videsinull(rsmtm1.Fields.Item("Prestation")) = "T141") And (facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM Or (prestationsoumisemtm(facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed))))) Or ((accesbd32.videsinull(rsmtm1.Fields.Item("Prestation")) = facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed) And ((accesbd32.videsinull(rsmtm1.Fields.Item("justifexo")) = "") Or (accesbd32.videsinull(rsmtm1.Fields.Item("justifexo")) = facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif)) And ((accesbd32.videsinull(rsmtm1.Fields.Item("parcours")) = "") Or (facfse.ident.parcours_de_soins = get_parcours_de_soins(accesbd32.videsinull(rsmtm1.Fields.Item("parcours"))))) And ((accesbd32.videsinull(rsmtm1.Fields.Item("topMT")) = "") Or (accesbd32.videsinull(rsmtm1.Fields.Item("topMT")) = opt))) Then

                                        ' Acts with no reimbursement rate keep mtm at 0 even when
                                        ' a row matches.
                                        If facfse.prest(saisiefse(ind1).prestfac(ind2)).tauxremb > 0 Then
                                            'le patient entre dans les criteres de soumission au mtm
                                            '****************************************************************
                                            'le calcul du mtm depend de la date de soins
                                            'si 2005 : MTM = 5 euros non majorable
                                            'si 2006 : test sur plafond mensuel de 5 euros
                                            'si 2007 : Taux sur BR (plafond majorable)

                                            'depuis 2007, le taux du mtm hors parcours est composé, le presciripteur peut choisir une des deux composantes :
                                            'du taux sur BR majore de 50% a l'assurlocal
                                            'du taux sur BR majoré de 20% minimum 5 euros

                                            If DateAndTime.DateDiff(DateInterval.Day, CDate(saisiefse(ind1).datesaisie), CDate("31/01/2009")) < 0 Then

                                                'selon avenant du 08/01/2009, depuis le 01/02/2009 taux de section 1 de 20% minimum 5 euros
                                                If 5 > arrondi1((arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb) * 20 / 100)) Then

                                                    ' In the latest date branch, the amount is 20% of
                                                    ' the base when that 20% stays under 5. Example:
                                                    ' base 20 gives 4, 5 > 4, so mtm becomes 4. For one
                                                    ' literal entry date, a regime 3 row and a regime 3
                                                    ' card use 25% instead. The test rounds the base
                                                    ' with arrondi1, but the stored amount is computed
                                                    ' on the unrounded base.
                                                    If rsmtm1.Fields.Item("regime").Value = 3 And Val(vitale.assure.Fields(VITALE_CODE_REGIME)) = 3 And saisiefse(ind1).datesaisie = "16/01/2008" Then
                                                        'cas particulier des kines pendant le mois de janvier 2008 => taux de 25%
                                                        facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * 25 / 100
                                                    Else
                                                        'Cas standard : MTM avec taux de 20% depuis le 01/02/2009
                                                        facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * 20 / 100
                                                    End If

                                                Else

                                                    ' When 20% of the base reaches 5 or more, the amount
                                                    ' is set to 5. Example: base 30 gives 6, 5 > 6 is
                                                    ' false, so mtm becomes 5.
                                                    facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = 5

                                                End If

                                            ElseIf DateAndTime.DateDiff(DateInterval.Day, CDate(saisiefse(ind1).datesaisie), CDate("01/01/2007")) <= 0 Then

                                                'cette condition doit etre testé avant celle de 2007, car test sur date systeme
                                                'si le montant de remboursement est superieur au plafond, le mtm est de 5€
                                                plafond = arrondi1((arrondi1(facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * zerorsinull(rsmtm1.Fields.Item("tauxhorsparcours"))) / 100))
                                                ' The middle date branch uses the row's
                                                ' tauxhorsparcours rate and caps the result at
                                                ' plafondmtm. Example: base 25 and rate 10 give 2.5;
                                                ' with plafondmtm 5, 5 > 2.5, so mtm becomes 2.5.
                                                ' Base 100 at the same rate gives 10, so mtm becomes
                                                ' 5. If determineplafondmtm has not run and
                                                ' plafondmtm is 0, mtm becomes 0.
                                                If plafondmtm > plafond Then

                                                    'le mtm est egal à un taux sur le montant de base de remboursement
                                                    facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = facfse.prest(saisiefse(ind1).prestfac(ind2)).baseremb * zerorsinull(rsmtm1.Fields.Item("tauxhorsparcours")) / 100
                                                Else

                                                    'le mtm est plafonne
                                                    facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = plafondmtm
                                                End If

                                                'calcul du plafond mensuel ok
                                            Else
                                                'le mtm est fixe 5 euros
                                                facfse.prest(saisiefse(ind1).prestfac(ind2)).mtm = 5
                                            End If

                                            'calcul du mtm ok

                                        End If


                                    End If

                                End If
                            End If
                        End If
                        ' The loop keeps reading after a match, which is why later matching rows
                        ' overwrite earlier ones.
                        rsmtm1.MoveNext()
                    Loop
                    ' The recordset is opened and closed only inside the modulationtaux branch, so
                    ' the other paths have nothing to release.
                    rsmtm1.Close()
                    rsmtm1 = Nothing
                End If
                'acte hors parcours ok
            End If
        End If
    End Function

    ''' <summary>
    ''' The specialty code comes from field 13 of the current situcps entry. Age band 1 uses
    ''' adsagemin/adsagemax, and band 2 uses hadsagemin/hadsagemax; a null minimum reads as 0 and a
    ''' null maximum as 999 through neufsinull. DateDiff by year counts calendar year boundaries,
    ''' not birthdays: a patient born on the last day of a year is counted as 1 on the next day.
    ''' </summary>
    Public Function condaccesdirect() As Short
        'renvoie 0 si non trouvee en table des specialité
        'renvoie 1 si acces direct sans condition
        'renvoie 2 si acces direct avec condtion
        Dim rs As DAO.Recordset

        Dim age As Integer

        Dim sql As String

        condaccesdirect = 0

        sql = "select * from specialites where code=" & situcps(situec).Fields(13)
        rs = bdd.OpenRecordset(sql, RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
            rs.Close()
            rs = Nothing
            Exit Function
        End If

        ' When all four bounds are zero or null, the specialty has no direct-access rule, and the
        ' result stays 0.
        If (zerosinull(rs.Fields("adsagemin")) = 0) And (zerosinull(rs.Fields("adsagemax")) = 0) And (zerosinull(rs.Fields("hadsagemin")) = 0) And (zerosinull(rs.Fields("hadsagemax")) = 0) Then

            rs.Close()
            rs = Nothing
            Exit Function

        Else
            ' A readable birth date gives an age at facfse.ident.datfse. An unreadable invoice
            ' date leaves the result at 0.
            If IsDate(cvdatejjmmaaaa(vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE))) Then

                If IsDate(facfse.ident.datfse) Then
                    age = DateAndTime.DateDiff(DateInterval.Year, CDate(cvdatejjmmaaaa(vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE))), facfse.ident.datfse)

                    ' Band 1 is tested first, so an age inside both bands returns 1.
                    If (age >= zerosinull(rs.Fields("adsagemin"))) And (age <= neufsinull(rs.Fields("adsagemax"))) Then
                        condaccesdirect = 1
                    ElseIf (age >= zerosinull(rs.Fields("hadsagemin"))) And (age <= neufsinull(rs.Fields("hadsagemax"))) Then
                        condaccesdirect = 2
                    End If
                Else
                    condaccesdirect = 0
                End If
            Else
                ' Without a readable birth date, a band that starts at 0 and ends above 200 covers
                ' every age, so it is chosen without an age. These tests use zerosinull, so a null
                ' maximum counts as 0 here and does not qualify.
                If (zerosinull(rs.Fields("adsagemin")) = 0) And (zerosinull(rs.Fields("adsagemax")) > 200) Then
                    condaccesdirect = 1
                ElseIf (zerosinull(rs.Fields("hadsagemin")) = 0) And (zerosinull(rs.Fields("hadsagemax")) > 200) Then
                    condaccesdirect = 2
                Else
                    Const date0 As String = "01010000"
                    ' Builds a substitute birth date from the first four characters of the stored
                    ' value followed by the date0 constant. If cvdatejjmmaaaa turns it into a
                    ' valid date, the age bands are applied to it; otherwise the result is 0.
                    Dim dTmp As String = Left(vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE), 4) & date0

                    If IsDate(cvdatejjmmaaaa(dTmp)) Then

                        If IsDate(facfse.ident.datfse) Then
                            age = DateAndTime.DateDiff(DateInterval.Year, CDate(cvdatejjmmaaaa(dTmp)), facfse.ident.datfse)

                            If (age >= zerosinull(rs.Fields("adsagemin"))) And (age <= neufsinull(rs.Fields("adsagemax"))) Then
                                condaccesdirect = 1
                            ElseIf (age >= zerosinull(rs.Fields("hadsagemin"))) And (age <= neufsinull(rs.Fields("hadsagemax"))) Then
                                condaccesdirect = 2
                            End If
                        Else
                            condaccesdirect = 0
                        End If
                    Else
                        condaccesdirect = 0
                    End If

                End If
            End If

        End If
        ' Every early exit above closes the recordset itself; this close covers the paths that
        ' fall through.
        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Turns a null field into 999 so an empty maximum leaves the age range open. entree must
    ''' expose a value member, as a DAO Field does. A non-null value is converted to Short and
    ''' throws beyond that range.
    ''' </summary>
    Function neufsinull(ByVal entree As Object) As Short
        If IsDBNull(entree.value) Then
            neufsinull = 999
        Else
            neufsinull = entree.value
        End If
    End Function
    ''' <summary>
    ''' Returns True when the patient falls under the pathway rules. The answer is False for an SMG
    ''' invoice, an AME patient, benec 0, or a missing, non-string or short birth date. It is also
    ''' False when any T152 row matches the patient. date0 defaults to the first entry's date, and
    ''' datderprest defaults to date_de_reference_AMO. Any exception gives False.
    ''' </summary>
    Public Function patientconcerne(ByVal en_AME As Boolean, Optional ByVal date0 As String = "", Optional ByVal datderprest As String = "") As Boolean
        Dim sql As String = ""
        Dim rs As Recordset = Nothing
        Dim agemin As Double
        Dim agemax As Double
        Dim numero As Integer = 0

        Try
            ' Reading saisiefse(0) can throw if the array is not set up; the Catch turns that into
            ' False.
            If date0 = "" Then date0 = saisiefse(0).datesaisie

            If datderprest = "" Then datderprest = date_de_reference_AMO

        Catch
            Return False
        End Try

        Try
            sql = "select * from t152"
            ' The result is set to True before the exclusions, so an empty T152 table, or one with
            ' no matching row, leaves the patient concerned.
            patientconcerne = True

            ' ON ne soumet pas les patients en AME au parcours de soins. 
            If (facfse.ident.SMGfse = "O") Then
                patientconcerne = False
                Exit Function
            End If

            If en_AME Then
                patientconcerne = False
                Exit Function
            End If

            If benec = 0 Then
                patientconcerne = False
                Exit Function
            End If
        Catch ex As Exception
            Log("Patient concerné erreur sur tests préliminaires de date de naissance " & numero)
            Return False
        End Try

        Dim ddn As Date
        Try


            ' numero records the step reached and is written to the log and message when an
            ' exception is caught.
            numero = -2
            If vitale.benef Is Nothing Then
                patientconcerne = False
                Exit Function
            End If

            numero = -1
            ' benec must be at least 1, so an array holding only index 0 gives no usable
            ' beneficiary.
            If UBound(vitale.benef) < 1 Then
                patientconcerne = False
                Exit Function
            End If

            numero = 0
            If vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE) Is Nothing Then
                patientconcerne = False
                Exit Function
            End If

            numero = 1
            If TypeOf vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE) IsNot String Then
                patientconcerne = False
                Exit Function
            End If

            numero = 2
            ' A birth date shorter than eight characters is refused before
            ' getDateDeNaissanceATester is called.
            If Len(vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE)) < 8 Then
                patientconcerne = False
                Exit Function
            End If

            numero = 3
            ' ddn, the value returned by getDateDeNaissanceATester, drives the age window, while
            ' the validity test further down reads the raw card field through cvdatejjmmaaaa.
            ddn = getDateDeNaissanceATester()

        Catch ex As Exception
            Log("Erreur sur tests de date de naissance " & numero)
            Return False
        End Try

        numero = -3

        Try

            numero = -2
            rs = bdd.OpenRecordset(sql, RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbSeeChanges)
            Try
                numero = -1
                If (rs.EOF And rs.BOF) Then Exit Try

                Do While Not rs.EOF
                    numero = 0
                    agemin = zerorsinull(rs.Fields("agemina"))
                    agemax = zerorsinull(rs.Fields("agemaxa"))

                    ' An age maximum of 0 or null is read as 999, which leaves the window open at
                    ' the top.
                    If agemax = 0 Then agemax = 999

                    numero = numero + 1
                    ' Zero in regime, caisse or centre acts as a wildcard. Each nested test raises
                    ' numero by one, so the logged number shows how deep a failing row got.
                    If (zerosinull(rs.Fields("regime")) = 0) Or (zerosinull(rs.Fields("regime")) = Val(vitale.assure.Fields(VITALE_CODE_REGIME))) Then

                        numero = numero + 1
                        If (zerosinull(rs.Fields("caisse")) = 0) Or (zerosinull(rs.Fields("caisse")) = Val(vitale.assure.Fields(VITALE_CAISSE_GESTIONNAIRE))) Then

                            numero = numero + 1
                            If ((zerosinull(rs.Fields("centre")) = 0) _
                            Or (zerosinull(rs.Fields("centre")) = Val(vitale.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)))) Then

                                numero = numero + 1
                                If (IsDate(cvdatejjmmaaaa(vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE))) _
                                Or controle_date_lunaire(cvdatejjmmaaaa(vitale.benef(benec).Fields(VITALE_DATE_NAISSANCE)))) Then

                                    numero = numero + 1
                                    If IsDate(datderprest) And IsDate(date0) Then

                                        numero = numero + 1
                                        ' The row applies only when date0 is later than ddn plus
                                        ' agemin years and datderprest is earlier than ddn plus
                                        ' agemax years. Example: agemin 16 with a birth date ten
                                        ' years before date0 fails the first half, and the row is
                                        ' skipped. Both arguments are strings compared with Date
                                        ' values, so they must convert to dates.
                                        If date0 > DateAdd(DateInterval.Year, agemin, ddn) AndAlso datderprest < DateAdd(DateInterval.Year, agemax, ddn) Then

                                            ' A row with a NIR applies only when compinterro
                                            ' matches it against the insured's number. A row with
                                            ' a mutuelle value applies only when compinterro
                                            ' matches it against the complementary contract. Blank
                                            ' values match everyone.
                                            numero = numero + 1

                                            'le remboursement n'etant plus possible sur les 90 derniers jours (pb de l'affil) on peut supprimer la condition du tiercae orga selon message etablissement payeur MEP FSV
                                            'n remboursement fonctionne a partir du 15.08.2007

                                            If accesbd32.videsinull(rs.Fields("NIR")) = "" _
                                                Or compinterro(vitale.assure.Fields(VITALE_NUMERO_IMMAT), accesbd32.videsinull(rs.Fields("NIR"))) Then

                                                numero = numero + 1
                                                'test sur tiercae organisme facultatif
                                                'si l'assure releve d'une compagnie a regime special
                                                'mais que l'organisme de soin de l'asurre n'en releve pas
                                                'on ne respecte pas la majorration
                                                If accesbd32.videsinull(rs.Fields("mutuelle")) = "" _
                                                    Or compinterro(Trim(facfse.ident.cc.contrat), accesbd32.videsinull(rs.Fields("mutuelle"))) Then

                                                    numero = numero + 1
                                                    patientconcerne = False

                                                End If

                                            End If
                                            ' The first row that matches ends the search and
                                            ' returns False with the recordset closed.
                                            If patientconcerne = False Then
                                                rs.Close()
                                                rs = Nothing
                                                Exit Function
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    rs.MoveNext()
                Loop

            Catch ex As Exception
                ' The inner handler covers errors while reading rows. The outer handler covers a
                ' failure to open the recordset, where rs may still be Nothing. Both show a
                ' message box as well as writing the log.
                MsgBox("Erreur lors de la recherche en table T152 " + Str(numero))
                Log("Erreur lors de la recherche en table T152 " + Str(numero))
                patientconcerne = False
                rs.Close()
                rs = Nothing
                Exit Function
            End Try
        Catch ex As Exception
            MsgBox("Erreur lors de la recherche en table T152 " + Str(numero))
            Log("Erreur lors de la recherche en table T152 " + Str(numero))
            patientconcerne = False
            If rs IsNot Nothing Then rs.Close()
            rs = Nothing
            Exit Function
        End Try

        ' Reached only when no row matched, so the result keeps the True set earlier.
        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Always returns True; gere_top_parcours copies this into majorationok on the branches that
    ''' call it.
    ''' </summary>
    Function determinemajorationok() As Boolean

        determinemajorationok = True

    End Function
    ''' <summary>
    ''' Always returns True; gere_top_parcours copies this into depassementok on the branches that
    ''' call it.
    ''' </summary>
    Function determinedepassementok() As Boolean

        determinedepassementok = True
    End Function
    ''' <summary>
    ''' True as soon as one act of the invoice passes prestaconcernee. Nothing is tested unless both
    ''' benec and situec are above 0. The entry loop stops at the first entry with no act and no
    ''' date, and the act loop stops at the first prestfac index of 0, which marks the end of an
    ''' entry's acts.
    ''' </summary>
    Public Function acteconcerne() As Boolean
        Dim ind1, ind2 As Integer

        acteconcerne = False

        If benec > 0 And situec > 0 Then

            For ind1 = 0 To 201
                If saisiefse(ind1).prestasaisie = "" And saisiefse(ind1).datesaisie = "" Then Exit For

                For ind2 = 0 To 201
                    If saisiefse(ind1).prestfac(ind2) = 0 Then Exit For
                    If prestaconcernee(ind1, ind2) Then
                        acteconcerne = True
                        Exit Function
                    End If

                Next

            Next

        End If

    End Function


    ''' <summary>
    ''' An act is concerned only if its entry date is valid and falls on or after the pathway start
    ''' date. It must then pass the category test for CCAM acts or the type test for other acts, and
    ''' T153 must hold no exclusion row for it. An invalid or earlier date leaves the result False.
    ''' </summary>
    Public Function prestaconcernee(ByVal ind1 As Integer, ByVal ind2 As Integer) As Boolean

        prestaconcernee = False

        If IsDate(saisiefse(ind1).datesaisie) Then

            If DateAndTime.DateDiff(DateInterval.Day, CDate(saisiefse(ind1).datesaisie), CDate("01/07/2005"), Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) <= 0 Then

                Dim strsqlparc As String
                Dim rsparc As DAO.Recordset

                If Not facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM Then

                    strsqlparc = "select * from prestations" & " where code='" & sqlchaine(Trim$(facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed)) & "'"
                    ' An unknown non-CCAM code leaves the result False here but still goes on to
                    ' the T153 test below, which can set it to True.
                    rsparc = bdd.OpenRecordset(strsqlparc, RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbSeeChanges)

                    If rsparc.EOF And rsparc.BOF Then

                        prestaconcernee = False
                    Else

                        ' Acts whose type is not "A" take the flag of the entry's first act. In
                        ' positionneparcourslignes that first flag has already been set to True
                        ' before this runs, so for index 0 it stays True.
                        If rsparc.Fields("Type").Value <> "A" Then
                            'il faut tester la valeur du 1er zero pour les cas ou il y a des actes gratuits et non gratuits dans la saisie
                            prestaconcernee = facfse.prest(saisiefse(ind1).prestfac(0)).soumisparcours
                            rsparc.Close()
                            rsparc = Nothing

                            Exit Function

                        End If

                    End If
                    rsparc.Close()
                    rsparc = Nothing
                End If

                If facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM Then

                    Dim codeactivite As String
                    codeactivite = "1"

                    ' Reads the practitioner's default activity code through the shared
                    ' vbcartecps.rs and closes it straight away. A missing practitioner row or a
                    ' null value keeps the code "1". identtableprat is concatenated without
                    ' quotes.
                    vbcartecps.rs = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat, RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbSeeChanges)
                    If vbcartecps.rs.EOF = False Then
                        If IsDBNull(vbcartecps.rs.Fields("defautCodeActivite").Value) Then
                            codeactivite = "1"
                        Else
                            codeactivite = Trim(vbcartecps.rs.Fields("defautCodeActivite").Value)
                        End If
                    End If
                    vbcartecps.rs.Close()
                    vbcartecps.rs = Nothing

                    Dim groupCatmed As GroupeSV
                    Dim groupIdentite As New GroupeSV

                    ' The lookup group is type 3101 with two fields, the act code and the activity
                    ' code. A result of type 3118 whose first field is AD, ID or PD marks the act
                    ' as not concerned, and the T153 test is skipped.
                    groupIdentite.TypeDeGroupe = 3101
                    groupIdentite.NombreDeChamps = 2
                    groupIdentite(0) = facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed
                    groupIdentite(1) = codeactivite

                    groupCatmed = ssvfse.RechercherValeurCCAMLocal("CCAM-12", "Catégorie médicale", False, groupIdentite)

                    If (Not groupCatmed Is Nothing) Then
                        If (groupCatmed.TypeDeGroupe = 3118 AndAlso (groupCatmed.Champ(0) = "AD" Or groupCatmed.Champ(0) = "ID" Or groupCatmed.Champ(0) = "PD")) Then
                            prestaconcernee = False
                            Exit Function
                        End If
                    End If
                    ' For CCAM acts, a T153 row excludes the act when its prestation, acteccam and
                    ' justifexo columns are each empty or equal to the act's grouping, code and
                    ' CCAM justification.
                    strsqlparc = "select * from T153 where " & _
                    " (prestation is null or prestation='' or prestation='" & sqlchaine(Trim(facfse.prest(saisiefse(ind1).prestfac(ind2)).regroupementCCAM)) & "')" & _
                    " and (acteccam is null or acteccam='' or acteccam='" & sqlchaine(facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed) & "')" & _
                    " and (justifexo is null or justifexo='' or justifexo='" & sqlchaine(facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustifCCAM) & "')"

                Else

                    ' For other acts, only rows without an acteccam value are considered, matched
                    ' on prestation and on the act's justification code.
                    strsqlparc = "select * from T153 where " _
                    & "(prestation is null or prestation='" & sqlchaine(facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed) & "')" _
                    & " and (acteccam is null) and (justifexo is null or justifexo='' or justifexo='" & facfse.prest(saisiefse(ind1).prestfac(ind2)).codjustif & "')"

                End If

                ' The nature-of-insurance filter follows the invoice: maternity uses "R", accident
                ' uses "A", and everything else uses "M"; a blank natureassu matches all three.
                If facfse.ident.matfse = "O" Then
                    strsqlparc = strsqlparc & " and (natureassu is null or natureassu='' or natureassu='R')"
                ElseIf facfse.ident.acctfse = "O" Then
                    strsqlparc = strsqlparc & " and (natureassu is null or natureassu='' or natureassu='A')"
                Else
                    strsqlparc = strsqlparc & " and (natureassu is null or natureassu='' or natureassu='M')"
                End If

                rsparc = bdd.OpenRecordset(strsqlparc, RecordsetTypeEnum.dbOpenDynaset, RecordsetOptionEnum.dbSeeChanges)

                ' A matching T153 row means the act is excluded, so only an empty result marks it
                ' concerned.
                If rsparc.EOF And rsparc.BOF Then prestaconcernee = True

                rsparc.Close()
                rsparc = Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' True when any act of the invoice matches T05BIS. CCAM acts are tested once for each of their
    ''' four AMO modifiers, and other acts by their complement code. The loops do not stop at a
    ''' match, and once set to True the result is never reset.
    ''' </summary>
    Public Function conditionurgence() As Boolean

        Dim ind1, ind2 As Integer
        Dim complementp As String

        conditionurgence = False

        For ind1 = 0 To 201
            If saisiefse(ind1).prestasaisie = "" And saisiefse(ind1).datesaisie = "" Then Exit For

            ' An entry with a date but no act is skipped; the outer loop stops only when both are
            ' blank.
            If saisiefse(ind1).prestasaisie <> "" Then


                For ind2 = 0 To 201
                    ' With benec or situec at 0 nothing is queried, and the result stays False.
                    If benec > 0 And situec > 0 Then

                        If saisiefse(ind1).prestfac(ind2) = 0 Then Exit For

                        Dim modccam As String
                        Dim rssql As String
                        Dim rs5bis As DAO.Recordset

                        If facfse.prest(saisiefse(ind1).prestfac(ind2)).prestaCCAM Then
                            'test par modificateur
                            For i As Integer = 1 To 4

                                ' modAMO is read at indexes 1 to 4, and each read runs a separate
                                ' query with that modifier.
                                modccam = facfse.prest(saisiefse(ind1).prestfac(ind2)).modCCAM.modAMO(i)
                                rssql = "select * from T05BIS where (ccam is null or ccam='" & sqlchaine(facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed) & "') and (prestation is null or prestation='" & sqlchaine(facfse.prest(saisiefse(ind1).prestfac(ind2)).regroupementCCAM) & "') and (modccam is null or modccam='" & sqlchaine(modccam) & " ') and complement is null"
                                rs5bis = bdd.OpenRecordset(rssql, RecordsetTypeEnum.dbOpenSnapshot)
                                If Not (rs5bis.EOF And rs5bis.BOF) Then
                                    conditionurgence = True
                                End If
                                rs5bis.Close()
                                rs5bis = Nothing
                            Next


                        Else
                            'par complément
                            complementp = facfse.prest(saisiefse(ind1).prestfac(ind2)).complementp

                            rssql = "select * from T05BIS where (prestation is null or prestation='" & sqlchaine(facfse.prest(saisiefse(ind1).prestfac(ind2)).presta_Renamed) & "') and (complement is null or complement='" & sqlchaine(complementp) & " ') and ccam is null and modccam is null"
                            rs5bis = bdd.OpenRecordset(rssql, RecordsetTypeEnum.dbOpenSnapshot)
                            If Not (rs5bis.EOF And rs5bis.BOF) Then
                                conditionurgence = True
                            End If
                            rs5bis.Close()
                            rs5bis = Nothing

                        End If
                    End If
                Next

            End If
        Next

    End Function

    ''' <summary>
    ''' Sets soumisparcours on every act of every entry when concerne is True; when it is False, the
    ''' flags keep whatever values they already had. For each entry, the first act's flag starts
    ''' True and is cleared if the executing specialty is excluded. If it stays True, the patient is
    ''' re-checked at that entry's date, and then each act takes either False or the result of
    ''' prestaconcernee.
    ''' </summary>
    Public Sub positionneparcourslignes(ByVal concerne As Boolean)

        Dim i, i2 As Integer

        If concerne Then

            For i = 0 To 201
                ' This loop stops at the first entry with no act, even if that entry has a date.
                If saisiefse(i).prestasaisie = "" Then Exit For

                i2 = 0

                facfse.prest(saisiefse(i).prestfac(i2)).soumisparcours = True

                If Trim(saisiefse(i).executantligne.specia) <> "" Then
                    If Not specialiteconcerneeparcours((saisiefse(i).executantligne.specia)) Then
                        facfse.prest(saisiefse(i).prestfac(i2)).soumisparcours = False
                    End If
                End If

                If facfse.prest(saisiefse(i).prestfac(i2)).soumisparcours Then

                    Dim boolconcerne As Boolean

                    ' Both dates passed to patientconcerne are the entry's own date, so the age
                    ' window is judged at the time of that act.
                    boolconcerne = patientconcerne(facfse.ident.en_AME, saisiefse(i).datesaisie, saisiefse(i).datesaisie)

                    If boolconcerne = False Then 'si le pt est deconc et que l acte est concerne, on met deconcerne 
                        For i2 = 0 To 201
                            If facfse.prest(saisiefse(i).prestfac(i2)).presta_Renamed = "" Then Exit For
                            facfse.prest(saisiefse(i).prestfac(i2)).soumisparcours = False
                        Next
                    Else

                        For i2 = 0 To 201
                            If facfse.prest(saisiefse(i).prestfac(i2)).presta_Renamed = "" Then Exit For

                            ' prestaconcernee(i, 0) reads back the first act's flag for acts whose
                            ' type is not "A", so the True set above carries over to that act.
                            facfse.prest(saisiefse(i).prestfac(i2)).soumisparcours = prestaconcernee(i, i2)


                        Next
                    End If

                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' Sets plafondmtm to the summed price of the acts listed in parameter ACTE_HP, multiplied by
    ''' the rate parameter and divided by 10000. Example: default "CS+MPC" with prices 23 and 2
    ''' gives 25, and the default rate of 1000 gives 25 * 1000 / 100 / 100 = 2.5. The starting value
    ''' 5 is always replaced.
    ''' </summary>
    Public Sub determineplafondmtm()
        Dim k As Integer
        Dim m As Integer

        Dim acte As String
        Dim acte1 As String
        Dim prixcalmtm As Double
        Dim prixtotal As Double


        k = 1
        m = 1

        plafondmtm = 5

        ' Modif pour le calcul du mtm prix tarif secteur et plus a partir de 2013 (Prix des actes en euros)

        acte = LireParametre(bdd, "ACTE_HP", "CS+MPC")

        prixcalmtm = LireParametre(bdd, "TAUX_UNCAM", 1000)

        ' Splits the parameter on "+". Example with "CS+MPC": k=3 takes "CS", m becomes 4, the
        ' next InStr returns 0 and ends the loop, and the remaining "MPC" is taken after it. A
        ' value without "+" is priced as a single act.
        If InStr(1, acte, "+", CompareMethod.Binary) > 0 Then
            k = InStr(m, acte, "+", CompareMethod.Binary)

            Do
                acte1 = Mid(acte, m, k - m)

                prixtotal = prixtotal + mtmprixacte(acte1)

                m = k + 1
                k = InStr(m, acte, "+", CompareMethod.Binary)
            Loop Until k = 0

            acte1 = Mid(acte, m, Len(acte) - m + 1)
        Else
            acte1 = acte
        End If

        ' Adds the last piece (or the whole value). An act missing from the price table adds 0.
        prixtotal = prixtotal + mtmprixacte(acte1)

        plafondmtm = prixtotal * prixcalmtm / 100 / 100

    End Sub
    ''' <summary>
    ''' Reads the agreed price of an act from the prixprest table whose name ends with posteuro.
    ''' Rows with convention 1 are used first, and rows with specia 0 are used only when none exist.
    ''' Both queries keep only rows whose finvalid is today or later, and the first row's prixconv
    ''' is returned; no row gives 0.
    ''' </summary>
    Public Function mtmprixacte(ByVal acte As String) As Double
        '04/2010 : gestion prix UNCAM (mpc) pour mtm
        Dim rs As DAO.Recordset

        Dim sql As String

        mtmprixacte = 0


        ' The date literal is written month first between # signs, as the DAO SQL dialect reads
        ' it, so the format must stay mm/dd/yyyy.
        sql = "select * from prixprest" & posteuro & " where convention=1 and prestation='" & sqlchaine(ucasejc(acte)) & "' and finvalid>=#" & VB6.Format(Now, "mm/dd/yyyy") & "#"

        rs = bdd.OpenRecordset(sql)

        If rs.EOF And rs.BOF Then
            rs.Close()
            rs = Nothing

            sql = "select * from prixprest" & posteuro & " where specia=0 and prestation='" & sqlchaine(ucasejc(acte)) & "' and finvalid>=#" & VB6.Format(Now, "mm/dd/yyyy") & "#"

            rs = bdd.OpenRecordset(sql)

        End If
        If Not rs.EOF Then mtmprixacte = zerorsinull(rs.Fields("prixconv"))

        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Turns a Boolean-like value into the text "True" or "false" for use in SQL strings. Numbers
    ''' count as True when non-zero, and a string that cannot convert to Boolean throws.
    ''' </summary>
    Public Function truec(ByVal entree As Object) As String
        'conversion d'un boolean en chaine True ou False pour pb dans requetes
        If entree Then
            truec = "True"
        Else
            truec = "false"
        End If
    End Function
    ''' <summary>
    ''' A specialty is concerned when its excluparc flag is not set. A code missing from the
    ''' specialites table counts as not concerned, and Str on a non-numeric value throws.
    ''' </summary>
    Public Function specialiteconcerneeparcours(ByVal specia As Object) As Boolean

        Dim strsql As String
        Dim rs As DAO.Recordset

        strsql = "select  excluparc from specialites where code=" & Trim(Str(specia)) & ""
        rs = bdd.OpenRecordset(strsql, RecordsetTypeEnum.dbOpenSnapshot)

        If Not (rs.EOF And rs.BOF) Then

            specialiteconcerneeparcours = Not rs.Fields("excluparc").Value

        Else

            specialiteconcerneeparcours = False

        End If

        rs.Close()
        rs = Nothing

    End Function

    ''' <summary>
    ''' Builds the pathway captions to offer for the current invoice and returns through
    ''' valeur_a_afficher the caption to select. Each exclusion gate returns a one-item list holding
    ''' PCS_NON_CONCERNE and clears the selection. The urgency case also clears it. Every other list
    ''' keeps valeur_actuelle. Gates run in order: patient, SMG, accident under regime AT08, acts,
    ''' practitioner, urgency.
    ''' </summary>
    Public Function getListeParcours(ByRef valeur_a_afficher As String _
                                   , ByVal valeur_actuelle As String _
                                   , ByVal choix_medecin_traitant As Boolean _
                                   , ByVal choix_autre_medecin_traitant As Boolean _
                                   , ByVal en_AME As Boolean _
                                   , ByVal enRegimeAt08 As Boolean _
                                   , ByVal date_fse As String) As List(Of String)


        Dim la_liste As List(Of String) = New List(Of String)


        ' patientconcerne is called without dates here, so the first entry's date and the
        ' reference date are used.
        If patientconcerne(en_AME) = False Then

            la_liste.Add(PCS_NON_CONCERNE)
            valeur_a_afficher = ""
            Return la_liste
        End If


        If facfse.ident.SMGfse = "O" Then

            la_liste.Add(PCS_NON_CONCERNE)
            valeur_a_afficher = ""

            Return la_liste

        End If

        If facfse.ident.acctfse = "O" And enRegimeAt08 Then

            'AT08 ne sont pas soumis au parcours
            la_liste.Add(PCS_NON_CONCERNE)
            valeur_a_afficher = ""

            Return la_liste

        End If

        'si y'a pas d'acte concerné, on n'affiche pas le parcours de soin
        If acteconcerne() = False Then
            la_liste.Add(PCS_NON_CONCERNE)
            valeur_a_afficher = ""
            Return la_liste
        End If

        'test si PS non concerné
        If ps_concerne_parcours() = False Then
            la_liste.Add(PCS_NON_CONCERNE)
            valeur_a_afficher = ""
            Return la_liste
        End If

        ' When an act qualifies as urgent, only the urgency and out-of-pathway choices are
        ' offered.
        If (conditionurgence() = True) Then
            la_liste.Add(PCS_URGENCE)
            la_liste.Add(PCS_HORS_PARCOURS)
            valeur_a_afficher = ""
            Return la_liste
        End If

        If choix_medecin_traitant = False Then

            ' Without a declared treating doctor, the direct-access code decides the list. Code 2
            ' never offers PCS_ACCES_DIRECT. Code 1 offers it only when
            ' choix_autre_medecin_traitant is set. Code 0 leads to the general lists further down.
            Dim acces As Short = condaccesdirect()

            If acces > 0 Then
                If acces = 2 Then

                    la_liste.Add(PCS_ACHOISIR)
                    If choix_autre_medecin_traitant Then

                        la_liste.Add(PCS_ORIENTE_MT)
                        la_liste.Add(PCS_HORS_RESIDENCE)
                        la_liste.Add(PCS_ARMEE)
                    End If

                    la_liste.Add(PCS_HORS_ACCES)
                    la_liste.Add(PCS_URGENCE)
                    la_liste.Add(PCS_HORS_PARCOURS)
                    valeur_a_afficher = valeur_actuelle
                    Return la_liste
                Else

                    If choix_autre_medecin_traitant Then

                        la_liste.Add(PCS_ACHOISIR)
                        la_liste.Add(PCS_ACCES_DIRECT)
                        la_liste.Add(PCS_HORS_ACCES)
                        la_liste.Add(PCS_ORIENTE_MT)
                        la_liste.Add(PCS_HORS_PARCOURS)
                        la_liste.Add(PCS_HORS_RESIDENCE)
                        la_liste.Add(PCS_URGENCE)
                        la_liste.Add(PCS_ARMEE)
                        valeur_a_afficher = valeur_actuelle
                        Return la_liste

                    Else

                        la_liste.Add(PCS_ACHOISIR)
                        la_liste.Add(PCS_HORS_ACCES)
                        la_liste.Add(PCS_HORS_PARCOURS)
                        la_liste.Add(PCS_HORS_RESIDENCE)
                        la_liste.Add(PCS_URGENCE)
                        la_liste.Add(PCS_ARMEE)
                        valeur_a_afficher = valeur_actuelle
                        Return la_liste

                    End If
                End If
            Else

                If choix_autre_medecin_traitant Then


                    ' The recently-installed and under-served choices are added before the prompt,
                    ' and only when their conditions hold on date_fse.
                    If recemmentinstalle(date_fse) Then la_liste.Add(PCS_GENE_NOUVEAU)
                    If sousmedicalisee(date_fse) Then la_liste.Add(PCS_SOUS_MEDICALISEE)
                    la_liste.Add(PCS_ACHOISIR)
                    la_liste.Add(PCS_ORIENTE_MT)
                    la_liste.Add(PCS_ORIENTE_AUTRE)
                    la_liste.Add(PCS_HORS_PARCOURS)
                    la_liste.Add(PCS_HORS_RESIDENCE)
                    la_liste.Add(PCS_URGENCE)
                    la_liste.Add(PCS_REMPLACE)
                    la_liste.Add(PCS_ARMEE)
                    valeur_a_afficher = valeur_actuelle
                    Return la_liste

                Else
                    'ces regles seront appliquees a partir de 2007
                    la_liste.Add(PCS_ACHOISIR)
                    la_liste.Add(PCS_HORS_PARCOURS)
                    la_liste.Add(PCS_HORS_RESIDENCE)
                    la_liste.Add(PCS_ARMEE)
                    la_liste.Add(PCS_URGENCE)
                    valeur_a_afficher = valeur_actuelle
                    Return la_liste


                End If
            End If
        Else

            ' A patient who declared this doctor as treating doctor gets only the treating, new
            ' treating and urgency choices.
            la_liste.Add(PCS_TRAITANT)
            la_liste.Add(PCS_NOUVEAU)
            la_liste.Add(PCS_URGENCE)
            valeur_a_afficher = valeur_actuelle

            Return la_liste

        End If

    End Function

    ''' <summary>
    ''' Writes topMT, IPS, majorationok, depassementok and modulationtaux on facfse.ident from the
    ''' chosen parcours_de_soins and the three check boxes. The first branch that matches wins, so
    ''' order matters: urgency comes before the exclusions, and hors résidence and armées come
    ''' before the checkJeMt test. Returns False only when a choice other than nonDefini reaches the
    ''' final branch and matches none of its cases.
    ''' </summary>
    Public Function gere_top_parcours(ByVal checkJeMt As Boolean, ByVal checkdeclmt As Boolean _
                                      , ByVal checkpasmt As Boolean _
                                      , ByVal en_AME As Boolean _
                                      , ByVal regimeAt As String _
                                      , ByVal dateFeuilleDeSoins As String) As Boolean

        'croisement de données entre IPS et top MT
        'checkmt => Patient choisit "Je déclare mon medecin traitant" : "O"
        'checkdeclmt     => Patient choisit "Je ne sais pas si je dois déclarer mon medecin traitant" : "N"
        'checkpasmt      => Patient choisit "Je considère que nous n'avons pas de medecin traitant" : non utilisé pour le moment
        'aucun              => Patient ne choisit aucune des options ci dessus : valeur : vide

        gere_top_parcours = True

        ' Urgency is fully applied only when conditionurgence confirms an urgent act. Otherwise
        ' the next branch sets just topMT and IPS and leaves the other three flags at their
        ' earlier values.
        If conditionurgence() = True And facfse.ident.parcours_de_soins = ParcoursDeSoin.choixurgence Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = "U"
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

        ElseIf facfse.ident.parcours_de_soins = ParcoursDeSoin.choixurgence Then

            If checkJeMt Then
                facfse.ident.topMT = "O"
            Else
                facfse.ident.topMT = " "
            End If

            facfse.ident.IPS = "U"

        ElseIf patientconcerne(en_AME) = False Then

            ' Each exclusion branch clears topMT and IPS to a space and turns modulation off.
            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

        ElseIf acteconcerne() = False Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

            'test si PS non concerné
        ElseIf ps_concerne_parcours() = False Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

        ElseIf facfse.ident.SMGfse = "O" Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

        ElseIf facfse.ident.acctfse = "O" And (regimeAt = "8" Or regimeAt = "08") Then

            facfse.ident.topMT = " "
            facfse.ident.IPS = " "
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

        ElseIf facfse.ident.parcours_de_soins = ParcoursDeSoin.horsresidence Then

            facfse.ident.IPS = "H"
            If checkdeclmt Then
                facfse.ident.topMT = "O"
            Else
                facfse.ident.topMT = "N"
            End If
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

        ElseIf facfse.ident.parcours_de_soins = ParcoursDeSoin.medecindesarmees Then

            facfse.ident.IPS = "M"
            If checkdeclmt Then
                facfse.ident.topMT = "O"
            Else
                facfse.ident.topMT = "N"
            End If
            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

            'mise à jour du topMT à O lorsque la case MT est cochée

        ElseIf checkJeMt Then

            ' Checking the treating doctor box overrides any later choice, including hors
            ' parcours: IPS becomes "N" for a new treating doctor and "T" otherwise, with
            ' majoration, excess and modulation all off.
            facfse.ident.topMT = "O"
            If facfse.ident.parcours_de_soins = ParcoursDeSoin.nouveautraitant Then
                facfse.ident.IPS = "N"
            Else
                facfse.ident.IPS = "T"
            End If

            facfse.ident.majorationok = False
            facfse.ident.depassementok = False
            facfse.ident.modulationtaux = False

            '--------------------------
            'HORS PARCOURS ou HORS SECTEUR ACCES DIECT
            '--------------------------
        ElseIf facfse.ident.parcours_de_soins = ParcoursDeSoin.horsparcours Or facfse.ident.parcours_de_soins = ParcoursDeSoin.horsaccesdirect Then

            '------------------
            'Patient NON sectorisé
            '------------------

            facfse.ident.IPS = "S"

            ' A direct-access specialist seen outside the conditions applies modulation only when
            ' the patient did not declare a treating doctor.
            If facfse.ident.parcours_de_soins = ParcoursDeSoin.horsaccesdirect Then

                'hors acces direct specifique
                If checkdeclmt Then

                    facfse.ident.topMT = "O"
                    facfse.ident.majorationok = determinemajorationok()
                    facfse.ident.depassementok = True
                    facfse.ident.modulationtaux = False

                Else
                    facfse.ident.majorationok = determinemajorationok()
                    facfse.ident.topMT = "N"
                    facfse.ident.depassementok = True
                    facfse.ident.modulationtaux = True

                End If

            Else
                ' Plain hors parcours always turns on modulation and allows the excess. topMT is
                ' "O" or "N" from the check boxes, or a space when neither box is checked.
                If checkdeclmt Then

                    facfse.ident.topMT = "O"
                ElseIf checkpasmt Then

                    facfse.ident.topMT = "N"
                Else

                    facfse.ident.topMT = " "
                End If

                'depassement autorise une seule fois
                facfse.ident.majorationok = determinemajorationok()
                facfse.ident.depassementok = True
                facfse.ident.modulationtaux = True
            End If

        ElseIf facfse.ident.parcours_de_soins = ParcoursDeSoin.medecintraitantsubstitution Then

            facfse.ident.topMT = "O"
            facfse.ident.IPS = "R"
            facfse.ident.majorationok = False
            facfse.ident.depassementok = False
            facfse.ident.modulationtaux = False

        ElseIf facfse.ident.parcours_de_soins = ParcoursDeSoin.accesdirect Then


            facfse.ident.topMT = "O"
            facfse.ident.IPS = "D"

            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

        ElseIf facfse.ident.parcours_de_soins = ParcoursDeSoin.orienteparmt Then

            facfse.ident.topMT = "O"
            facfse.ident.IPS = "O"

            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False

        ElseIf facfse.ident.parcours_de_soins = ParcoursDeSoin.orienteautre Then

            facfse.ident.topMT = "O"
            facfse.ident.IPS = "M"

            facfse.ident.majorationok = determinemajorationok()
            facfse.ident.depassementok = determinedepassementok()
            facfse.ident.modulationtaux = False


        Else

            ' The recently-installed and under-served choices are accepted only when checkdeclmt
            ' is set and recemmentinstalle or sousmedicalisee holds on the care sheet date.
            If checkdeclmt = True Then

                'cas specifique
                If recemmentinstalle(dateFeuilleDeSoins) And facfse.ident.parcours_de_soins = ParcoursDeSoin.generalisteNouvellementInstalle Then

                    'medecin recemment installe
                    '-------------------------
                    facfse.ident.topMT = "O"
                    facfse.ident.IPS = "J"

                    facfse.ident.majorationok = determinemajorationok()
                    facfse.ident.depassementok = determinedepassementok()
                    facfse.ident.modulationtaux = False

                ElseIf sousmedicalisee(dateFeuilleDeSoins) And facfse.ident.parcours_de_soins = ParcoursDeSoin.sousMedicalisee Then

                    'zone sous medicalisee
                    '--------------------
                    facfse.ident.topMT = "O"
                    facfse.ident.IPS = "B"

                    facfse.ident.majorationok = determinemajorationok()
                    facfse.ident.depassementok = determinedepassementok()
                    facfse.ident.modulationtaux = False
                Else
                    If facfse.ident.parcours_de_soins <> ParcoursDeSoin.nonDefini Then

                        gere_top_parcours = False

                    End If
                End If

            Else

                If facfse.ident.parcours_de_soins <> ParcoursDeSoin.nonDefini Then

                    gere_top_parcours = False

                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Used for every quoted text value in this module's queries. Example: l'acte becomes l''acte,
    ''' which the SQL parser reads back as a single apostrophe inside the literal.
    ''' </summary>
    Private Function sqlchaine(ByVal valeur As String) As String
        'double les apostrophes d'une valeur placée entre quotes dans une requete
        Return Replace(valeur, "'", "''")
    End Function

End Module
