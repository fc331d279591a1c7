' Links VITALE card reads, the patient table and the care form Formsoin. A beneficiary read from
' the card is looked up by name and birth date in rechercher_patient_vitale.
' mise_a_jour_champs_patient then copies insured and beneficiary data into the current
' dyna_patient record, and into the module-level patient array, which it reads back later in the
' same call. libelleregime and libelledestinataire build display labels from the orgadest table.
' exportdossiervitale writes one beneficiary's card data to a hex-encoded INI file. Option Compare
' Text makes every string =, <> and Select Case in this module case-insensitive.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility

Module donnpatient
    ''' <summary>
    ''' Holds one beneficiary's identity and address as plain strings. mise_a_jour_champs_patient
    ''' builds the address, postcode, town and dd/mm/yyyy birth date here from the card before
    ''' writing them to the record.
    ''' </summary>
    Structure donnpatass
        Dim nom As String
        Dim prenom As String
        Dim nomass As String
        Dim prenomass As String
        Dim adresse As String
        Dim datenais As String
        Dim numeroimm As String
        Dim qualite As String
        Dim typident As String
        Dim datefindroits As String
        Dim datefincentpcent As String
        Dim libellecv As String
        Dim cp As String
        Dim ville As String
    End Structure
    ''' <summary>
    ''' Bounds 0 to 20 give 21 slots. Callers index it with the same beneficiary number they use for
    ''' VITALE.benef, so that number must stay within 0 to 20.
    ''' </summary>
    Public patient(20) As donnpatass
    Public indpat As Int16
    ''' <summary>
    ''' Shared query text: rechercher_patient_vitale and mise_a_jour_champs_patient overwrite it.
    ''' libelleregime and libelledestinataire declare a local of the same name, so they never touch
    ''' it.
    ''' </summary>
    Public sqlstr As String
    Public libspe As String
    Public psconcerneparcours As Boolean

    ''' <summary>
    ''' Copies only the stored postcode into form field r(5). It does nothing when dyna_patient has
    ''' no current row.
    ''' </summary>
    Sub charger_fds_patient()
        ' EOF and BOF both true means the recordset is empty, so there is no current row to read
        ' Fields from.
        If dyna_patient.EOF And dyna_patient.BOF Then Exit Sub

        With Formsoin
            .r(5).Text = videsinull(dyna_patient.Fields("cp"))
        End With

    End Sub
    ''' <summary>
    ''' Shows the insured person's address block and situation on Formsoin, but only when benec is
    ''' above zero and dyna_patient has a row.
    ''' </summary>
    Sub charger_sup_assure()
        With Formsoin

            ' Clears the four fields first, so when benec is 0 or the recordset is empty the form
            ' shows blanks rather than a previous patient's values.
            .r(4).Text = ""
            .r(5).Text = ""
            .r(6).Text = ""
            .r(7).Text = ""

        End With
        If benec > 0 Then
            If Not dyna_patient.EOF And Not dyna_patient.BOF Then

                With Formsoin
                    .r(4).Text = videsinull(dyna_patient.Fields("adresseassu"))

                    .r(5).Text = videsinull(dyna_patient.Fields("cpassu"))
                    .r(6).Text = videsinull(dyna_patient.Fields("villeassu"))
                    ' Maps the situation code 0 to 15 onto checkbox S0 to S15 with the same
                    ' number. Any other value ticks nothing, and boxes already ticked are never
                    ' cleared here.
                    Select Case zerosinull(dyna_patient.Fields("situassu"))
                        Case 0
                            .S0.CheckState = 1
                        Case 1
                            .S1.CheckState = 1
                        Case 2
                            .S2.CheckState = 1
                        Case 3
                            .S3.CheckState = 1
                        Case 4
                            .S4.CheckState = 1
                        Case 5
                            .S5.CheckState = 1
                        Case 6
                            .S6.CheckState = 1
                        Case 7
                            .S7.CheckState = 1
                        Case 8
                            .S8.CheckState = 1
                        Case 9
                            .S9.CheckState = 1
                        Case 10
                            .S10.CheckState = 1
                        Case 11
                            .S11.CheckState = 1
                        Case 12
                            .S12.CheckState = 1
                        Case 13
                            .S13.CheckState = 1
                        Case 14
                            .S14.CheckState = 1
                        Case 15
                            .S15.CheckState = 1

                    End Select

                    ' The free-text note in r(7) is shown only for situation 2. For every other
                    ' situation r(7) stays blank from the reset above.
                    If zerosinull(dyna_patient.Fields("situassu")) = 2 Then

                        .r(7).Text = videsinull(dyna_patient.Fields("notesituassu"))

                    End If

                End With

            End If
        End If


    End Sub
    ''' <summary>
    ''' Builds a patient search from the card's family name, first name and yyyymmdd birth date, in
    ''' one of three forms, and hands it to db_dyna_patient. Names go through normalizenomprenom
    ''' first, so an apostrophe in a name becomes a doubled quote inside the SQL literal.
    ''' </summary>
    Sub rechercher_patient_vitale(ByVal indvitale)

        ' A birth date that cannot be a calendar date is matched on the raw datelunaire column.
        ' mise_a_jour_champs_patient stores that column from the same first 8 characters.
        If isdatelunaire(Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 1, 8)) = True Then

            sqlstr = "select * from patient where nom like '" & _
            trtaccentforlike(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_NOM_PATRO))) & _
            "' and prenom like '" & trtaccentforlike(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_PRENOM))) & _
            "' and datelunaire='" & Replace(Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 1, 8), "'", "''") & "'"

        Else

            ' Tests the card date rearranged as dd/mm/yyyy. For a card value yyyymmdd the test
            ' string is dd/mm/yyyy.
            If IsDate(Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & _
            Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 1, 4)) = True Then

                ' Jet date literals between # are read month first, so the same digits are written
                ' as #mm/dd/yyyy#.
                sqlstr = "select * from patient where nom like '" & _
                        trtaccentforlike(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_NOM_PATRO))) & _
                        "' and prenom like '" & trtaccentforlike(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_PRENOM))) & _
                        "' and dnaiss=#" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & _
                        Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 7, 2) & _
                        "/" & Mid(VITALE.benef(indvitale).Fields(VITALE_DATE_NAISSANCE), 1, 4) & "#"
            Else

                ' With neither a lunar nor a valid date, only the two names are matched, so
                ' several patients may be returned.
                sqlstr = "select * from patient where nom like '" & _
                       trtaccentforlike(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_NOM_PATRO))) & _
                       "' and prenom like '" & trtaccentforlike(normalizenomprenom(VITALE.benef(indvitale).Fields(VITALE_PRENOM))) & "'"

            End If
        End If

        db_dyna_patient(sqlstr)
    End Sub
    ''' <summary>
    ''' Returns True when an 8-character yyyymmdd string has a month above 12 or a day above that
    ''' month's maximum. For example, month 13 or day 30 in February both give True. Any length
    ''' other than 8 gives False.
    ''' </summary>
    Function isdatelunaire(ByVal dateaaaammjj As String) As Boolean
        isdatelunaire = False
        If Len(dateaaaammjj) <> 8 Then
            Exit Function
        End If
        ' The two-digit substring is compared with a number, so VB converts it to a number: "13" >
        ' 12 is True, and "09" is 9.
        If Mid(dateaaaammjj, 5, 2) > 12 Then
            isdatelunaire = True
            Exit Function
        End If

        Select Case Mid(dateaaaammjj, 5, 2)

            ' Months with 31 days. Only a day above 31 flags them.
            Case "01", "03", "05", "07", "08", "10", "12"

                If Mid(dateaaaammjj, 7, 2) > 31 Then
                    isdatelunaire = True
                    Exit Function
                End If

            ' February allows up to 29 whatever the year, so day 29 in a non-leap year is not
            ' flagged.
            Case "02"

                If Mid(dateaaaammjj, 7, 2) > 29 Then
                    isdatelunaire = True
                    Exit Function
                End If

            ' The remaining months, including "00", get a 30-day limit.
            Case Else

                If Mid(dateaaaammjj, 7, 2) > 30 Then
                    isdatelunaire = True
                    Exit Function
                End If

        End Select
    End Function
    ''' <summary>
    ''' Thin wrapper: the row insert itself is done by db_dyna_add_patient with the same beneficiary
    ''' index.
    ''' </summary>
    Sub creer_patient(ByVal indp As Integer)
        db_dyna_add_patient(indp)
    End Sub
    ''' <summary>
    ''' Thin wrapper over db_dyna_upd_patient.
    ''' </summary>
    Sub misajour_patient(ByVal indp)
        db_dyna_upd_patient(indp)
    End Sub
    ''' <summary>
    ''' Doubles every apostrophe so the text can sit inside a single-quoted SQL literal. Trace:
    ''' "O'NEIL" finds the quote at 2 and rebuilds as "O'" + "'" + "NEIL" = "O''NEIL". The search
    ''' then resumes at 4 and finds no more.
    ''' </summary>
    Function normalizenomprenom(ByVal entree) As String

        Dim naq As String = entree
        Dim inds As Int16
        Dim contdebut As String
        Dim contfin As String

        inds = 1
        ' The loop ends when InStr finds no apostrophe at or after inds. Because inds skips past
        ' each inserted quote, a quote is never doubled twice.
        Do Until InStr(inds, naq, "'", CompareMethod.Text) = 0

            inds = InStr(inds, naq, "'", CompareMethod.Text)

            ' A quote in the last position has nothing after it, so the function appends one quote
            ' and returns at once.
            If inds = Len(naq) Then
                normalizenomprenom = naq + "'"
                Exit Function
            Else
                ' contdebut keeps the text up to and including the quote, and contfin the rest, so
                ' one extra quote is inserted just after the found one.
                contdebut = Strings.Left(naq, inds)
                contfin = Strings.Right(naq, Len(naq) - inds)

                naq = contdebut + "'" + contfin
                ' Skips over the original quote and the inserted one. Without this the loop would
                ' find the new quote and never end.
                inds = inds + 2

            End If

        Loop

        normalizenomprenom = naq

    End Function
    ''' <summary>
    ''' Copies the card data for beneficiary indpati into the current dyna_patient row, which must
    ''' already be in DAO edit or add mode. This sub never calls Update on dyna_patient, so the
    ''' caller saves the row. It also fills patient(indpati), whose values then decide several
    ''' fields. In TLA mode with read type 2 it rewrites the patient's periodecodecouv rows
    ''' directly.
    ''' </summary>
    Sub mise_a_jour_champs_patient(ByVal indpati As Integer)
        With dyna_patient

            ' Insured-person fields always come from VITALE.assure, whichever beneficiary indpati
            ' is.
            .Fields("secuassu").Value = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
            .Fields("serievitale").Value = VITALE.assure.Fields(VITALE_NUMERO_SERIE)

            ' Sex is derived only when the field is empty and this beneficiary is the insured, from
            ' the first NIR digit: 1 gives H, anything else F. A stored value is never overwritten.
            If IsDBNull(.Fields("sEXE").Value) And VITALE.benef(indpati).Fields(VITALE_QUALITE) = "00" Then
                If Left(VITALE.assure.Fields(VITALE_NUMERO_IMMAT), 1) = "1" Then

                    .Fields("sEXE").Value = "H"

                Else

                    .Fields("sEXE").Value = "F"

                End If

            End If
            ' Val then "00" pads the key to two digits, so "7" gives "07". A non-numeric key gives
            ' "00".
            .Fields("clesecuassu").Value = VB6.Format(Val(VITALE.assure.Fields(VITALE_CLE_MATRICULE)), "00")
            .Fields("typeimmat").Value = VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION)
            .Fields("regime").Value = VITALE.assure.Fields(VITALE_CODE_REGIME)
            .Fields("centregest").Value = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
            .Fields("caissegest").Value = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
            .Fields("codegestion").Value = VITALE.assure.Fields(VITALE_CODE_GESTION)
            ' The insured's name is taken from beneficiary 1, not from indpati, whichever
            ' beneficiary is being saved.
            .Fields("nomassu").Value = VITALE.benef(1).Fields(VITALE_NOM_PATRO)

            ' Writes only when the names differ ignoring case, so a stored spelling that differs
            ' only in case is kept.
            If Not UCase(videsinull(.Fields("prenomassu"))) = UCase(VITALE.benef(1).Fields(VITALE_PRENOM)) Then
                .Fields("prenomassu").Value = VITALE.benef(1).Fields(VITALE_PRENOM)
            End If

            ' Both date arguments use date_de_reference_AMO. The result goes to codald as returned
            ' by voirald.
            .Fields("codald").Value = voirald(indpati, VITALE.benef(indpati).Fields(VITALE_ALD), date_de_reference_AMO, date_de_reference_AMO)

            .Fields("ranggem").Value = VITALE.benef(indpati).Fields(VITALE_RANG_GEMELLAIRE)

            ' The secu field, immatriculation number followed by its key, is written only for
            ' quality "00"; other beneficiaries keep their stored secu.
            If VITALE.benef(indpati).Fields(VITALE_QUALITE) = "00" Then
                .Fields("secu").Value = VITALE.assure.Fields(VITALE_NUMERO_IMMAT) & VITALE.assure.Fields(VITALE_CLE_MATRICULE)


            End If

            .Fields("qualite").Value = VITALE.benef(indpati).Fields(VITALE_QUALITE)

            .Fields("situationfactu").Value = voirsitu(indpati, VITALE.benef(indpati).Fields(VITALE_SITUATION), date_de_reference_AMO, date_de_reference_AMO)

            ' Each tla_ field is rewritten with its own value passed through videsinull, which
            ' replaces the stored value, including a stored Null, with what videsinull returns.
            .Fields("tla_typecontexte").Value = videsinull(.Fields("tla_typecontexte"))
            .Fields("tla_accidentdc").Value = videsinull(.Fields("tla_accidentdc"))
            .Fields("tla_noacctrav").Value = videsinull(.Fields("tla_noacctrav"))
            .Fields("tla_zoneamc").Value = videsinull(.Fields("tla_zoneamc"))

            ' tla_recup records whether this read was made in TLA mode; it is set False otherwise.
            If VITALE_MODE_TLA Then
                .Fields("tla_recup").Value = True
                If VITALE_TYPE_LECTURE = 2 Then
                    If VITALE.cbenef(indpati).nbpercc > 0 Then
                        ' Selects every coverage period already stored for this patient by its
                        ' identifiant, so the card's list fully replaces them.
                        sqlstr = "select * from periodecodecouv where idpatient=" & Trim(CStr(.Fields("identifiant").Value))
                        Dim rstccv As DAO.Recordset
                        Dim c As Integer
                        rstccv = base_patient.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                        ' Deletes all existing rows before adding any, so a card with fewer
                        ' periods than before leaves no stale rows.
                        Do Until rstccv.EOF
                            rstccv.Delete()
                            rstccv.MoveNext()
                        Loop
                        ' Adds one row per card period, 1 to nbpercc. An empty start or end date
                        ' is stored as Null; any other goes through cvdatejjmmaaaa.
                        For c = 1 To VITALE.cbenef(indpati).nbpercc
                            rstccv.AddNew()
                            rstccv.Fields("idpatient").Value = dyna_patient.Fields("identifiant").Value
                            If VITALE.cbenef(indpati).percc(c).Fields(0) = "" Then
                                rstccv.Fields("datedebut").Value = DBNull.Value
                            Else
                                rstccv.Fields("datedebut").Value = cvdatejjmmaaaa(VITALE.cbenef(indpati).percc(c).Fields(0))
                            End If
                            If VITALE.cbenef(indpati).percc(c).Fields(1) = "" Then
                                rstccv.Fields("datefin").Value = DBNull.Value
                            Else
                                rstccv.Fields("datefin").Value = cvdatejjmmaaaa(VITALE.cbenef(indpati).percc(c).Fields(1))
                            End If

                            rstccv.Fields("codeald").Value = VITALE.cbenef(indpati).percc(c).Fields(2)
                            rstccv.Fields("codesitu").Value = VITALE.cbenef(indpati).percc(c).Fields(3)
                            rstccv.Update()
                        Next c
                        rstccv.Close()

                    End If
                End If

            Else

                .Fields("tla_recup").Value = False

            End If


            ' Read type 2 takes complementary-cover data from Strfse.facfse.ident.cc. Any other
            ' type takes it from the beneficiary's card fields.
            If VITALE_TYPE_LECTURE = 2 Then

                ' The member number is copied only when a contract exists and voirdroitscomp
                ' reports "O" at date_de_reference_AMC; otherwise the stored noadhermut stays.
                If Not Strfse.facfse.ident.cc.contrat = "" And _
                    voirdroitscomp(indpati, VITALE.benef(indpati).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC) = "O" Then
                    .Fields("noadhermut").Value = Strfse.facfse.ident.cc.noadherent
                End If
                ' RTrim strips the trailing padding of the contract field before it is stored.
                .Fields("identmutuelle").Value = RTrim(Strfse.facfse.ident.cc.contrat)

                .Fields("hotegestionnaireAMC").Value = Strfse.facfse.ident.cc.hote
                .Fields("traitementAMC").Value = Strfse.facfse.ident.cc.indictrt
                .Fields("domaineAMC").Value = Trim(Strfse.facfse.ident.cc.domaine)
                .Fields("routagefluxAMC").Value = Strfse.facfse.ident.cc.Routage
                .Fields("aiguillageSTS").Value = Strfse.facfse.ident.cc.aiguillage
                .Fields("noamc").Value = Strfse.facfse.ident.cc.numeroAMC
                .Fields("noassureAMC").Value = Strfse.facfse.ident.cc.identifiantassureAMC
            Else
                ' The card path stores the mutual identifier, rights and guarantees together.
                ' garantiesmutuelle is assigned again below with the same value.
                .Fields("identmutuelle").Value = VITALE.benef(indpati).Fields(VITALE_COMPL_MUTUELLE)
                .Fields("droitsmutuelle").Value = voirdroitscomp(indpati, VITALE.benef(indpati).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC)
                .Fields("garantiesmutuelle").Value = VITALE.benef(indpati).Fields(VITALE_COMPL_GARANTIES)

                ' Outside TLA mode the member number typed in choixbenvit.Text1 is stored, under
                ' the same "O" rights condition as the read type 2 branch.
                If VITALE_MODE_TLA = False Then
                    If Not choixbenvit.Text1.Text = "" And _
                        voirdroitscomp(indpati, VITALE.benef(indpati).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC) = "O" Then

                        .Fields("noadhermut").Value = choixbenvit.Text1.Text
                    End If

                End If

                .Fields("garantiesmutuelle").Value = VITALE.benef(indpati).Fields(VITALE_COMPL_GARANTIES)

            End If
        End With

        ' From here the card data is staged in patient(indpati) and then written to the record
        ' under rules that protect stored values.
        patient(indpati).nom = VITALE.benef(indpati).Fields(VITALE_NOM_PATRO)
        patient(indpati).prenom = VITALE.benef(indpati).Fields(VITALE_PRENOM)
        patient(indpati).adresse = VITALE.benef(indpati).Fields(VITALE_ADRESSE)

        If Not Trim(VITALE.benef(indpati).Fields(VITALE_ADRESSE2)) = "" Then

            patient(indpati).adresse = patient(indpati).adresse + vbNewLine & VITALE.benef(indpati).Fields(VITALE_ADRESSE2)

        End If
        If Not Trim(VITALE.benef(indpati).Fields(VITALE_ADRESSE3)) = "" Then

            patient(indpati).adresse = patient(indpati).adresse + vbNewLine & VITALE.benef(indpati).Fields(VITALE_ADRESSE3)

        End If

        If Not Trim(VITALE.benef(indpati).Fields(VITALE_ADRESSE4)) = "" Then

            patient(indpati).adresse = patient(indpati).adresse + vbNewLine & VITALE.benef(indpati).Fields(VITALE_ADRESSE4)

        End If

        If Not Trim(VITALE.benef(indpati).Fields(VITALE_ADRESSE5)) = "" Then

            If IsNumeric(Left(VITALE.benef(indpati).Fields(VITALE_ADRESSE5), 5)) Then

                If Left(VITALE.benef(indpati).Fields(VITALE_ADRESSE5), 5) > 1000 Then

                    patient(indpati).cp = Left(VITALE.benef(indpati).Fields(VITALE_ADRESSE5), 5)
                    patient(indpati).ville = Right(VITALE.benef(indpati).Fields(VITALE_ADRESSE5), _
                                             Len(VITALE.benef(indpati).Fields(VITALE_ADRESSE5)) - 5)

                Else

                    patient(indpati).adresse = patient(indpati).adresse + vbNewLine & VITALE.benef(indpati).Fields(VITALE_ADRESSE5)

                End If

            Else

                patient(indpati).adresse = patient(indpati).adresse + vbNewLine & VITALE.benef(indpati).Fields(VITALE_ADRESSE5)

            End If
        End If
        ' Rearranges yyyymmdd to dd/mm/yyyy. An empty card date gives "//", only 2 characters
        ' long.
        patient(indpati).datenais = Mid(VITALE.benef(indpati).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & _
                                    Mid(VITALE.benef(indpati).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & _
                                    Mid(VITALE.benef(indpati).Fields(VITALE_DATE_NAISSANCE), 1, 4)


        ' Uses the qualite already held in patient(indpati), not the card field; this sub never
        ' assigns it.
        If patient(indpati).qualite = "00" Then

            If Not patient(indpati).adresse = "" Then
                dyna_patient.Fields("adresseassu").Value = patient(indpati).adresse
                dyna_patient.Fields("cpassu").Value = patient(indpati).cp
                dyna_patient.Fields("villeassu").Value = patient(indpati).ville
            End If
        End If


        ' When the patient has a referring doctor, the convention code is taken from field 2 of
        ' bloc1cps.
        If Strfse.facfse.ident.patientmedecinreferent Then
            dyna_patient.Fields("conventionreferent").Value = bloc1cps.Fields(2)
        End If
        ' Name and first name are replaced only when they differ ignoring case, as for prenomassu.
        If Not UCase(videsinull(dyna_patient.Fields("nom"))) = UCase(patient(indpati).nom) Then
            dyna_patient.Fields("nom").Value = patient(indpati).nom
        End If

        If Not UCase(videsinull(dyna_patient.Fields("prenom"))) = UCase(patient(indpati).prenom) Then
            dyna_patient.Fields("prenom").Value = patient(indpati).prenom
        End If

        ' The raw 8 characters are stored whenever a birth date is present, even if it is a valid
        ' date. This is the column rechercher_patient_vitale matches for lunar dates.
        If Len(patient(indpati).datenais) >= 8 Then

            dyna_patient.Fields("datelunaire").Value = Left(VITALE.benef(indpati).Fields(VITALE_DATE_NAISSANCE), 8)

        End If


        ' dnaiss is written only when the date is a real calendar date, so lunar dates never reach
        ' it.
        If IsDate(patient(indpati).datenais) Then

            dyna_patient.Fields("dnaiss").Value = VB6.Format(patient(indpati).datenais, "dd/mm/yyyy")

        End If

        ' The address, postcode and town are filled only when the stored address is empty, so an
        ' address already stored is never overwritten from the card. Postcode and town are written
        ' only if a postcode was parsed.
        If videsinull(dyna_patient.Fields("adresse")) = "" Then

            If Not patient(indpati).adresse = "" Then
                dyna_patient.Fields("adresse").Value = patient(indpati).adresse
                If Not Trim(patient(indpati).cp) = "" Then
                    dyna_patient.Fields("cp").Value = patient(indpati).cp
                    dyna_patient.Fields("ville").Value = patient(indpati).ville
                End If
            End If
        End If
        ' datemaj is set to the current date as a dd/mm/yyyy string.
        dyna_patient.Fields("datemaj").Value = VB6.Format(Date.Now, "dd/mm/yyyy")

        ' Maps quality codes to lienassu: "04" gives 2, "09" gives 3, "02", "03", "05" and "08"
        ' give 0, and "00" gives an empty string. Any other code leaves lienassu unchanged.
        Select Case patient(indpati).qualite
            Case "04"
                dyna_patient.Fields("lienassu").Value = 2
            Case "02"
                dyna_patient.Fields("lienassu").Value = 0
            Case "03"

                dyna_patient.Fields("lienassu").Value = 0
            Case "05"
                dyna_patient.Fields("lienassu").Value = 0
            Case "08"

                dyna_patient.Fields("lienassu").Value = 0
            Case "00"
                dyna_patient.Fields("lienassu").Value = ""
            Case "09"
                dyna_patient.Fields("lienassu").Value = 3

        End Select

    End Sub
    ''' <summary>
    ''' Builds a label for a paying organisation from orgadest. The first query narrows by regime,
    ''' caisse and centre as the regime allows. If that finds nothing, a second, broader query is
    ''' tried. If both miss, the raw codes are returned. aveccrlf chooses a multi-line layout or a
    ''' single line separated by double spaces.
    ''' </summary>
    Function libelleregime(ByVal regime As String, ByVal caisse As String, ByVal centre As String, ByVal aveccrlf As Boolean) As String
        libelleregime = ""

        ' Caisse "349" returns a fixed label without any query.
        If caisse = "349" Then
            libelleregime = "Carte de test du CNDA"
            Exit Function
        End If

        Dim rstrch As DAO.Recordset
        Dim sqlstr As String

        sqlstr = ""
        ' Val strips leading zeros, so regime "01" falls in Case 1. Regime 5 matches on regime
        ' alone, 1 adds caisse, and 3 adds centre as given.
        Select Case Val(regime)

            Case 5
                sqlstr = "select * from orgadest where regime=" & Val(regime)

            Case 1
                sqlstr = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse)


            Case 3
                sqlstr = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse) & " and centre='" & Replace(centre, "'", "''") & "'"

            ' Regime 0 leaves sqlstr empty, so no query runs and the function returns "".
            Case 0

            ' Other regimes compare centre with a "0" prefixed: regime "02", caisse "751" and
            ' centre "123" query centre='0123'.
            Case Else
                sqlstr = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse) & " and centre='0" & Replace(centre, "'", "''") & "'"

        End Select

        ' Guards the lookup so regime 0 opens no recordset.
        If Not sqlstr = "" Then
            rstrch = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

            ' First query empty: fall back to regime alone for 5, or regime plus caisse for the
            ' rest, dropping the centre.
            If rstrch.EOF And rstrch.BOF Then
                Select Case Val(regime)

                    Case 5
                        sqlstr = "select * from orgadest where regime=" & Val(regime)
                    Case Else
                        sqlstr = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse)

                End Select

                ' The first recordset is closed before the variable is reused for the fallback
                ' query.
                rstrch.Close()
                rstrch = Nothing
                rstrch = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                ' Both queries missed. The label is the raw codes, plus a second line saying there
                ' is no information when aveccrlf is set.
                If rstrch.EOF And rstrch.BOF Then
                    If aveccrlf Then
                        libelleregime = "Régime : " & regime & " Caisse : " & caisse & " Centre : " & centre & vbCrLf & _
                                "Pas d'information sur le régime destinataire"
                    Else
                        libelleregime = "Régime : " & regime & " Caisse : " & caisse & " Centre : " & centre
                    End If
                Else
                    ' The first matching row supplies name, regime label, address, postcode, town,
                    ' phone and fax. Null columns become whatever videsinull returns.
                    If aveccrlf Then
                        libelleregime = videsinull(rstrch.Fields("libelle")) & " (" & videsinull(rstrch.Fields("libelleregime")) & ")" & vbCrLf & _
                                    videsinull(rstrch.Fields("adresse1")) & " " & videsinull(rstrch.Fields("adresse2")) & vbCrLf & _
                                    videsinull(rstrch.Fields("codpost")) & " " & videsinull(rstrch.Fields("ville")) & vbCrLf & _
                                    "Tél : " & videsinull(rstrch.Fields("telephone")) & " Fax : " & videsinull(rstrch.Fields("fax"))
                    Else
                        libelleregime = videsinull(rstrch.Fields("libelle")) & " (" & videsinull(rstrch.Fields("libelleregime")) & ")  " & _
                                    videsinull(rstrch.Fields("adresse1")) & " " & videsinull(rstrch.Fields("adresse2")) & _
                                     "  " & _
                                    videsinull(rstrch.Fields("codpost")) & " " & videsinull(rstrch.Fields("ville")) & _
                                    "  Tél : " & videsinull(rstrch.Fields("telephone")) & " Fax : " & videsinull(rstrch.Fields("fax"))
                    End If

                End If
            Else
                If aveccrlf Then
                    libelleregime = videsinull(rstrch.Fields("libelle")) & " (" & videsinull(rstrch.Fields("libelleregime")) & ")" & vbCrLf & _
                                videsinull(rstrch.Fields("adresse1")) & " " & videsinull(rstrch.Fields("adresse2")) & vbCrLf & _
                                videsinull(rstrch.Fields("codpost")) & " " & videsinull(rstrch.Fields("ville")) & vbCrLf & _
                                "Tél : " & videsinull(rstrch.Fields("telephone")) & " Fax : " & videsinull(rstrch.Fields("fax"))
                Else

                    libelleregime = videsinull(rstrch.Fields("libelle")) & " (" & videsinull(rstrch.Fields("libelleregime")) & ")  " & _
                                   videsinull(rstrch.Fields("adresse1")) & " " & videsinull(rstrch.Fields("adresse2")) & _
                                   "  " & _
                                   videsinull(rstrch.Fields("codpost")) & " " & videsinull(rstrch.Fields("ville")) & _
                                   "  Tél : " & videsinull(rstrch.Fields("telephone")) & " Fax : " & videsinull(rstrch.Fields("fax"))
                End If
            End If
            rstrch.Close()
            rstrch = Nothing
        End If
    End Function
    ''' <summary>
    ''' Same lookup and fallback as libelleregime; only the regime 3 query differs. It matches
    ''' caisse against destinataire and centre against centreinfo, both as numbers.
    ''' </summary>
    Function libelledestinataire(ByVal regime As String, ByVal caisse As String, ByVal centre As String, ByVal aveccrlf As Boolean) As String
        libelledestinataire = ""

        If caisse = "349" Then
            libelledestinataire = "Carte de test du CNDA"
            Exit Function
        End If

        Dim rstrch As DAO.Recordset
        Dim sqlstr As String

        sqlstr = ""
        Select Case Val(regime)

            Case 5
                sqlstr = "select * from orgadest where regime=" & Val(regime)

            Case 1
                sqlstr = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse)


            Case 3
                ' Val turns both codes into numbers, so "0123" and "123" match the same row here.
                sqlstr = "select * from orgadest where regime=" & Val(regime) & " and destinataire=" & Val(caisse) & " and centreinfo=" & Val(centre) & ""

            Case 0

            Case Else
                sqlstr = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse) & " and centre='0" & Replace(centre, "'", "''") & "'"

        End Select

        If Not sqlstr = "" Then
            rstrch = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

            If rstrch.EOF And rstrch.BOF Then
                Select Case Val(regime)

                    Case 5
                        sqlstr = "select * from orgadest where regime=" & Val(regime)
                    Case Else
                        sqlstr = "select * from orgadest where regime=" & Val(regime) & " and caisse=" & Val(caisse)

                End Select

                rstrch.Close()
                rstrch = Nothing
                rstrch = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                If rstrch.EOF And rstrch.BOF Then
                    If aveccrlf Then
                        libelledestinataire = "Régime : " & regime & " Caisse : " & caisse & " Centre : " & centre & vbCrLf & _
                                "Pas d'information sur le régime destinataire"
                    Else
                        libelledestinataire = "Régime : " & regime & " Caisse : " & caisse & " Centre : " & centre
                    End If
                Else
                    If aveccrlf Then
                        libelledestinataire = videsinull(rstrch.Fields("libelle")) & " (" & videsinull(rstrch.Fields("libelleregime")) & ")" & vbCrLf & _
                                    videsinull(rstrch.Fields("adresse1")) & " " & videsinull(rstrch.Fields("adresse2")) & vbCrLf & _
                                    videsinull(rstrch.Fields("codpost")) & " " & videsinull(rstrch.Fields("ville")) & vbCrLf & _
                                    "Tél : " & videsinull(rstrch.Fields("telephone")) & " Fax : " & videsinull(rstrch.Fields("fax"))
                    Else
                        libelledestinataire = videsinull(rstrch.Fields("libelle")) & " (" & videsinull(rstrch.Fields("libelleregime")) & ")  " & _
                                    videsinull(rstrch.Fields("adresse1")) & " " & videsinull(rstrch.Fields("adresse2")) & _
                                     "  " & _
                                    videsinull(rstrch.Fields("codpost")) & " " & videsinull(rstrch.Fields("ville")) & _
                                    "  Tél : " & videsinull(rstrch.Fields("telephone")) & " Fax : " & videsinull(rstrch.Fields("fax"))
                    End If
                End If
            Else
                If aveccrlf Then

                    libelledestinataire = videsinull(rstrch.Fields("libelle")) & " (" & videsinull(rstrch.Fields("libelleregime")) & ")" & vbCrLf & _
                                videsinull(rstrch.Fields("adresse1")) & " " & videsinull(rstrch.Fields("adresse2")) & vbCrLf & _
                                videsinull(rstrch.Fields("codpost")) & " " & videsinull(rstrch.Fields("ville")) & vbCrLf & _
                                "Tél : " & videsinull(rstrch.Fields("telephone")) & " Fax : " & videsinull(rstrch.Fields("fax"))

                Else

                    libelledestinataire = videsinull(rstrch.Fields("libelle")) & " (" & videsinull(rstrch.Fields("libelleregime")) & ")  " & _
                                   videsinull(rstrch.Fields("adresse1")) & " " & videsinull(rstrch.Fields("adresse2")) & _
                                   "  " & _
                                   videsinull(rstrch.Fields("codpost")) & " " & videsinull(rstrch.Fields("ville")) & _
                                   "  Tél : " & videsinull(rstrch.Fields("telephone")) & " Fax : " & videsinull(rstrch.Fields("fax"))

                End If

            End If
            rstrch.Close()
            rstrch = Nothing
        End If
    End Function
    ''' <summary>
    ''' Turns a numeric yyyymmdd string into yyyy-mm-dd: "12345678" gives "1234-56-78". A 6-digit
    ''' input gives "1234-56-" with an empty day. Non-numeric or shorter input is returned
    ''' unchanged.
    ''' </summary>
    Function cvdateaaaammjjtiret(ByVal dateentree As String) As String

        If IsNumeric(dateentree) And Len(dateentree) >= 6 Then

            cvdateaaaammjjtiret = Mid(dateentree, 1, 4) & "-" & Mid(dateentree, 5, 2) & "-" & Mid(dateentree, 7, 2)

        Else

            cvdateaaaammjjtiret = dateentree

        End If

    End Function

    ''' <summary>
    ''' Writes key=value under [application] in the given INI file through the Windows
    ''' WritePrivateProfileString API. An existing key is replaced. The API's return value is
    ''' ignored.
    ''' </summary>
    Sub exportdonneeini(ByVal application As String, ByVal cle As String, ByVal valeur As String, ByVal fichier As String)
        Dim ret As Integer
        ret = WritePrivateProfileString(application, cle, valeur, fichier)

    End Sub
    ''' <summary>
    ''' Writes one beneficiary's card data to the INI file dossiertemp &amp; fichier, hex-encoded by
    ''' tohexasigems, with dates as yyyy-mm-dd. It then renames the file into dossier. Section
    ''' "line-1" holds the beneficiary, and a second section "line-2" is added when that beneficiary
    ''' is not flagged as read. "dw"/rowcount records how many sections were written.
    ''' </summary>
    Sub exportdossiervitale(ByVal dossiertemp, ByVal dossier, ByVal fichier, ByVal beneficiaire)

        Dim statut As Int16
        Dim stime As Int16
        Dim sbmut As Integer
        Dim pmut As Integer
        stime = 1
        statut = 0
        ' Section name "line-1". stime is reused below as both section number and row count.
        Dim strsec As String = "line-" & VB6.Format(stime, "0")

        ' statut, written as c_lu, is 1 for quality "00". It is also 1 for "06" when this is
        ' beneficiary 1 and indbvit is 1. Every other case gives 0.
        If VITALE.benef(beneficiaire).Fields(VITALE_QUALITE) = "00" Then
            statut = 1
        End If

        If VITALE.benef(beneficiaire).Fields(VITALE_QUALITE) = "06" Then

            If beneficiaire = 1 Then
                If indbvit = 1 Then
                    statut = 1
                End If

            End If

        End If

        exportdonneeini(strsec, "c_lu", VB6.Format(statut, "0"), dossiertemp & fichier)


        ' Every value except dates and c_rc_periodesmutuelle goes through tohexasigems, so the
        ' file holds hex text, not raw characters.
        exportdonneeini(strsec, "c_id_nompatronymique", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_NOM_USUEL)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_id_nomusuel", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_NOM_PATRO)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_id_prenomusuel", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_PRENOM)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_id_datenaissance", cvdateaaaammjjtiret(VITALE.benef(beneficiaire).Fields(VITALE_DATE_NAISSANCE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_id_ranggemellaire", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_RANG_GEMELLAIRE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_id_nirassure", tohexasigems(VITALE.assure.Fields(VITALE_NUMERO_IMMAT) & " " & VITALE.assure.Fields(VITALE_CLE_MATRICULE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_ro_coderegime", tohexasigems(VITALE.assure.Fields(VITALE_CODE_REGIME)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_ro_caisserattachement", tohexasigems(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_ro_centregestionnaire", tohexasigems(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_ro_codegestion", tohexasigems(VITALE.assure.Fields(VITALE_CODE_GESTION)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_ro_qualite", tohexasigems(VB6.Format(Val(VITALE.benef(beneficiaire).Fields(VITALE_QUALITE)), "#0")), dossiertemp & fichier)

        ' The certified number and its date are written only when the card carries one.
        If Not VITALE.benef(beneficiaire).Fields(VITALE_NIR_CERTIFIE) = "" Then

            exportdonneeini(strsec, "c_id_nircertifie", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_NIR_CERTIFIE) & " " & _
                                                     VITALE.benef(beneficiaire).Fields(VITALE_CLE_NIR_CERTIFIE)), dossiertemp & fichier)

            exportdonneeini(strsec, "c_id_datecertification", cvdateaaaammjjtiret(VITALE.benef(beneficiaire).Fields(VITALE_DATE_NIR_CERTIFIE)), dossiertemp & fichier)
        End If
        exportdonneeini(strsec, "c_id_adresse", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_ADRESSE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_amo_codeservice", tohexasigems(VITALE.benef(beneficiaire).Fields(VITALE_SERVICE_AMO)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_amo_debutservice", cvdateaaaammjjtiret(VITALE.benef(beneficiaire).Fields(VITALE_DEBUT_SERVICE_AMO)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_amo_finservice", cvdateaaaammjjtiret(VITALE.benef(beneficiaire).Fields(VITALE_FIN_SERVICE_AMO)), dossiertemp & fichier)

        ' Every mutual entry writes to the same key names in the same section, so with several
        ' entries only the last one's values remain in the file.
        If VITALE.cbenef(beneficiaire).nbmutuelle > 0 Then
            For sbmut = 1 To VITALE.cbenef(beneficiaire).nbmutuelle

                ' The CMU contract, matched against NO_CONTRAT_CMU, writes c_cmu_ keys. Each
                ' period overwrites c_cmu_debut and c_cmu_fin, leaving the last period.
                If VITALE.cbenef(beneficiaire).mutuelle(sbmut).Fields(VITALE_MUT_IDENT) = NO_CONTRAT_CMU Then

                    exportdonneeini(strsec, "c_cmu_typecmu", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(sbmut).Fields(VITALE_MUT_IDENT)), dossiertemp & fichier)
                    If VITALE.cbenef(beneficiaire).nbpermutuelle > 0 Then

                        For pmut = 1 To VITALE.cbenef(beneficiaire).nbpermutuelle

                            exportdonneeini(strsec, "c_cmu_debut", cvdateaaaammjjtiret(VITALE.cbenef(beneficiaire).perdmut(pmut).Fields(VITALE_MUT_DEBUTDROITS)), dossiertemp & fichier)
                            exportdonneeini(strsec, "c_cmu_fin", cvdateaaaammjjtiret(VITALE.cbenef(beneficiaire).perdmut(pmut).Fields(VITALE_MUT_FINDROITS)), dossiertemp & fichier)

                        Next pmut

                    End If

                Else

                    ' Any other contract writes its identifier, services, processing indicator and
                    ' routing code as c_rc_ and c_mut_ keys.
                    exportdonneeini(strsec, "c_rc_nioamc", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(sbmut).Fields(VITALE_MUT_IDENT)), dossiertemp & fichier)
                    exportdonneeini(strsec, "c_mut_servicesassocies", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(sbmut).Fields(VITALE_MUT_SERVICESSTS)), dossiertemp & fichier)
                    exportdonneeini(strsec, "c_mut_indictrt", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(sbmut).Fields(VITALE_MUT_INDICTRT)), dossiertemp & fichier)
                    exportdonneeini(strsec, "c_mut_codests", tohexasigems(VITALE.cbenef(beneficiaire).mutuelle(sbmut).Fields(VITALE_MUT_AIGUILLAGESTS)), dossiertemp & fichier)
                    If VITALE.cbenef(beneficiaire).nbpermutuelle > 0 Then

                        For pmut = 1 To VITALE.cbenef(beneficiaire).nbpermutuelle

                            ' Written raw, not hex, and only the period start. Each period
                            ' overwrites the previous one.
                            exportdonneeini(strsec, "c_rc_periodesmutuelle", VITALE.cbenef(beneficiaire).perdmut(pmut).Fields(VITALE_MUT_DEBUTDROITS), dossiertemp & fichier)

                        Next pmut
                    End If

                End If
            Next sbmut
        End If
        ' Complementary data blocks also share key names, so only the last block survives, as with
        ' the mutual entries.
        If VITALE.cbenef(beneficiaire).nbdonneescomp > 0 Then
            For sbmut = 1 To VITALE.cbenef(beneficiaire).nbdonneescomp

                exportdonneeini(strsec, "c_amc_numcompB2", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_COMPB2)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_numcompedi", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_COMPEDI)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_numadherent", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_ADHERENT)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_indictraitement", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_INDICTRT)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_debutvaliditedonnees", cvdateaaaammjjtiret(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_DEBUTVALID)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_finvaliditedonnees", cvdateaaaammjjtiret(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_FINVALID)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_coderoutageflux", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_ROUTAGE)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_identhote", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_IDENTHOTE)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_nomdomaine", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_DOMAINE)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_codests", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_AIGUILLAGESTS)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_typeservice", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_TYPSERVSTS)), dossiertemp & fichier)
                exportdonneeini(strsec, "c_amc_servicesassocies", tohexasigems(VITALE.cbenef(beneficiaire).donneescomp(sbmut).Fields(VITALE_COMPL_SERVICESSTS)), dossiertemp & fichier)

            Next sbmut
        End If
        ' A beneficiary not flagged as read gets a second section, "line-2", with c_lu 0. The
        ' insured person's data below then goes there.
        If statut = 0 Then
            stime = 2
            strsec = "line-" & VB6.Format(stime, "0")
            exportdonneeini(strsec, "c_lu", VB6.Format(statut, "0"), dossiertemp & fichier)

        End If
        ' rowcount is 1 or 2, matching the number of line- sections.
        exportdonneeini("dw", "rowcount", VB6.Format(stime, "0"), dossiertemp & fichier)
        ' From here everything goes to strsec: line-1 when statut is 1, where it rewrites keys
        ' already written above and adds the card keys, or line-2 otherwise.
        exportdonneeini(strsec, "c_id_nirassure", tohexasigems(VITALE.assure.Fields(VITALE_NUMERO_IMMAT) & " " & VITALE.assure.Fields(VITALE_CLE_MATRICULE)), dossiertemp & fichier)


        ' Looks through beneficiaries 1 to indbvit-1 for quality "00" to name the insured in
        ' line-2. If several match, the last one wins.
        If statut = 0 Then
            For sbmut = 1 To indbvit - 1
                If VITALE.benef(sbmut).Fields(VITALE_QUALITE) = "00" Then
                    exportdonneeini(strsec, "c_id_nomusuel", tohexasigems(VITALE.benef(sbmut).Fields(VITALE_NOM_PATRO)), dossiertemp & fichier)
                    exportdonneeini(strsec, "c_id_prenomusuel", tohexasigems(VITALE.benef(sbmut).Fields(VITALE_PRENOM)), dossiertemp & fichier)
                    exportdonneeini(strsec, "c_id_datenaissance", cvdateaaaammjjtiret(VITALE.benef(sbmut).Fields(VITALE_DATE_NAISSANCE)), dossiertemp & fichier)
                End If
            Next sbmut
        End If
        exportdonneeini(strsec, "c_ro_coderegime", tohexasigems(VITALE.assure.Fields(VITALE_CODE_REGIME)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_ro_caisserattachement", tohexasigems(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_ro_centregestionnaire", tohexasigems(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_ro_codegestion", tohexasigems(VITALE.assure.Fields(VITALE_CODE_GESTION)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_carte_numserie", tohexasigems(VITALE.assure.Fields(VITALE_NUMERO_SERIE)), dossiertemp & fichier)
        exportdonneeini(strsec, "c_carte_finvalidite", cvdateaaaammjjtiret(VITALE.assure.Fields(VITALE_DATE_FIN_VALIDITE)), dossiertemp & fichier)

        ' Pumps the message loop 100001 times before renaming.
        For sbmut = 0 To 100000

            Application.DoEvents()

        Next sbmut
        ' Errors from Rename are ignored, so if the move fails, for example because the target
        ' already exists, the file stays in dossiertemp and no error is raised.
        On Error Resume Next

        ' Target name is "sv-B" plus the two-digit beneficiary number, plus a VB6 "yyyymmddnnss"
        ' stamp, where nn means minutes, plus ".txt".
        Rename(dossiertemp & fichier, dossier & "sv-" & "B" & VB6.Format(beneficiaire, "00") & "-" & VB6.Format(Now, "yyyymmddnnss") & ".txt")

    End Sub

    ''' <summary>
    ''' Replaces each character with the hex of its Asc code, with no padding or separator. "AB"
    ''' gives "4142", a character below 16 gives one digit (a tab gives "9"), and empty input gives
    ''' "". Accented letters depend on the system ANSI code page that Asc uses.
    ''' </summary>
    Function tohexasigems(ByVal entree) As String

        Dim conv As String
        Dim indstr As Integer
        tohexasigems = ""
        For indstr = 1 To Len(entree)

            conv = Hex(Asc(Mid(entree, indstr, 1)))

            tohexasigems = tohexasigems & conv

        Next indstr

    End Function

End Module
