' Reads the health-insurance card's blocks through FISISV_RecupStruct into the shared VITALE
' structure, normalises them, and offers helpers to pick a beneficiary, rebuild older block
' layouts and decide complementary coverage. charger_carte_vitale drives the read. Block 0 becomes
' the insured record; each later beneficiary block opens a new slot indexed by indbvit, and blocks
' 102 to 111 are attached as they arrive. charger_donnees_vitale then copies beneficiary 1 into
' PatientVitale(indpat). SSVBuffer2Bloc and SSVBloc2Buffer convert between the "<#F>"-delimited
' text buffer and SSVBloc, and StockerStruct140 with MyVerySpecial_RecupStruct replays converted
' blocks from struct140 when ModeLecteurSV is not 0. voirdroitscomp reads the per-beneficiary
' counters filled during loading, so it needs charger_carte_vitale to have run first.
Option Compare Text
Imports Fisisv32


Public Module Vitale_function

    ''' <summary>
    ''' Date against which casspecialsansperiode measures a quality-06 beneficiary's age; this
    ''' module only reads it.
    ''' </summary>
    Public globdatderprest As Date
    ''' <summary>
    ''' voirdroitscomp's per-period loop compares the beneficiary's complementary mutual field with
    ''' this value and NO_CONTRAT_CMU_BIS; a match switches off the regime-based shortcut to "O".
    ''' </summary>
    Public NO_CONTRAT_CMU As String
    Public NO_CONTRAT_CMU_BIS As String
    Public NO_CONTRAT_CMU_TER As String
        ''' <summary>
        ''' Rewrites the codes of beneficiary contind in place as fixed-width zero-padded strings,
        ''' with defaults for non-numeric values. It also reformats the birth date. It runs right
        ''' after each beneficiary block is parsed, so every later reader sees the padded form.
        ''' </summary>
        Public Sub controle_donnees_vitale(ByVal contind)

        ' The insured block is shared by all beneficiaries, so it is normalised once, when the
        ' first beneficiary (slot 1) is checked.
        If contind = 1 Then

            If IsNumeric(VITALE.assure.Fields(VITALE_CODE_REGIME)) Then
                ' Val then Format pads without truncating: "7" becomes "07", " 12" becomes "12",
                ' and "123" stays "123". A non-numeric value such as "AB" falls to the "00"
                ' default below.
                VITALE.assure.Fields(VITALE_CODE_REGIME) = Format(Val(VITALE.assure.Fields(VITALE_CODE_REGIME)), "00")
            Else
                VITALE.assure.Fields(VITALE_CODE_REGIME) = "00"
            End If
            If IsNumeric(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)) Then
                VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = Format(Val(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)), "000")
            Else
                VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "000"
            End If
            If IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
                VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = Format(Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)), "0000")
            Else
                VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0000"
            End If
        End If

        ' An eight-character date gets four zeros appended, so 20010203 becomes 200102030000.
        ' charger_donnees_vitale and cvdatejjmmaaaa read only the first eight characters, so they
        ' still see the same date.
        If Len(VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE)) = 8 Then
            Dim chaine As String = VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE) & "0000"
            VITALE.benef(contind).Fields(VITALE_DATE_NAISSANCE) = chaine
        End If

        'formatage bénéficiaire
        If IsNumeric(VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE)) Then
            ' The "0" pattern drops leading zeros, so "01" becomes "1". A non-numeric twin rank
            ' defaults to "1", not "0".
            VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE) = Format(Val(VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE)), "0")
        Else
            VITALE.benef(contind).Fields(VITALE_RANG_GEMELLAIRE) = "1"
        End If

        ' Padding to two digits turns "6" into "06", the exact string that casspecialsansperiode
        ' and voirdroitscomp compare against.
        If IsNumeric(VITALE.benef(contind).Fields(VITALE_QUALITE)) Then
            VITALE.benef(contind).Fields(VITALE_QUALITE) = Format(Val(VITALE.benef(contind).Fields(VITALE_QUALITE)), "00")
        Else
            VITALE.benef(contind).Fields(VITALE_QUALITE) = "00"
        End If
    End Sub
    ''' <summary>
    ''' Marks the card absent and sets the insured field count to 0; the Fields array itself keeps
    ''' its old contents.
    ''' </summary>
    Public Sub enleve_vitale()

        vitpresente = False
        VITALE.assure.FieldsCount = 0
    End Sub
    ''' <summary>
    ''' Reads up to 301 blocks. Index 0 must be the insured block, or a popup is shown and nothing
    ''' else is loaded. Each later block is dispatched on the type returned by FISISV_RecupStruct,
    ''' and a negative return ends the loop. Blocks 105 to 111 attach to the most recent
    ''' beneficiary. Afterwards, slots up to 19 that this card did not fill are cleared, so data
    ''' from an earlier card does not remain. The first beneficiary is then loaded into the patient
    ''' record.
    ''' </summary>
    Public Sub charger_carte_vitale()

        VITALE.Initialize()
        ' Slot 0 stays unused; the first beneficiary lands in slot 1 because indbvit is
        ' incremented before storing.
        indbvit = 0

        For index As Integer = 0 To 300
            If index = 0 Then
                ' The output buffer is reallocated with Chr(0) on each call, so text from a longer
                ' earlier block cannot linger past the end of a shorter one.
                tbv = New String(Chr(0), SSVTAILLEBUFFER)
                ret = FISISV_RecupStruct(index, tbv, SSVTAILLEBUFFER)
                TrapError(ret)
                If ret = VITALE_NO_BLOC_ASSURE Then
                    VITALE.assure = SSVBuffer2Bloc(tbv)
                    ' Accident-work and family blocks are emptied here. A card without blocks 102
                    ' or 103 therefore does not inherit the previous card's values.
                    VITALE.accidenttravail.Type = 0
                    ReDim VITALE.accidenttravail.Fields(0)
                    VITALE.accidenttravail.FieldsCount = 0
                    VITALE.amofamille.Type = 0
                    ReDim VITALE.amofamille.Fields(0)
                    VITALE.amofamille.FieldsCount = 0
                    ' When the insured block number is 40 and the reader flag is off, the insured
                    ' fields are also copied into the 14-field type-101 layout of assurecomp131.
                    If VITALE_NO_BLOC_ASSURE = 40 And (lecteurunquarante = False) Then
                        conversion40_101()
                    End If
                Else
                    teleservices_librairie.afficherPopUp("Pas de 4 ??  " & Str(VITALE_NO_BLOC_ASSURE), PopupErreurType.INFORMATION, "")
                    Exit Sub
                End If
                If ret < 0 Then Exit For
            Else
                tbv = New String(Chr(0), SSVTAILLEBUFFER)

                ret = FISISV_RecupStruct(index, tbv, SSVTAILLEBUFFER)
                TrapError(ret)
                If ret < 0 Then Exit For
                ' ret now carries the block type, which picks where the parsed buffer is stored.
                Select Case ret
                    Case VITALE_NO_BLOC_BENEFICIAIRE
                        indbvit = indbvit + 1
                        VITALE.benef(indbvit) = SSVBuffer2Bloc(tbv)
                        controle_donnees_vitale(indbvit)
                        ' The counters start at zero for each new beneficiary because the
                        ' following 105 to 109 and 111 blocks increment them.
                        VITALE.cbenef(indbvit).presencegroupe105 = False
                        VITALE.cbenef(indbvit).nbperdamo = 0
                        VITALE.cbenef(indbvit).nbpercc = 0
                        VITALE.cbenef(indbvit).nbmutuelle = 0
                        VITALE.cbenef(indbvit).nbpermutuelle = 0
                        VITALE.cbenef(indbvit).nbdonneescomp = 0
                        VITALE.cbenef(indbvit).nbrufcomp = 0
                        ' A type-41 beneficiary block with a non-blank field 7 also goes through
                        ' conversionmutuelle131140 for that slot.
                        If ret = 41 Then
                            If Trim(VITALE.benef(indbvit).Fields(7)) <> "" Then conversionmutuelle131140(indbvit)
                        End If
                    Case 102
                        VITALE.amofamille = SSVBuffer2Bloc(tbv)
                    Case 103
                        VITALE.accidenttravail = SSVBuffer2Bloc(tbv)
                        ret = VITALE.accidenttravail.Fields(0)
                    Case 105
                        VITALE.cbenef(indbvit).presencegroupe105 = True
                        ' A 105 block whose trimmed text is exactly 11 characters resets the AMO
                        ' period count to 0 instead of adding a period.
                        If Len(Trim(tbv)) = 11 Then
                            VITALE.cbenef(indbvit).nbperdamo = 0
                        Else
                            VITALE.cbenef(indbvit).nbperdamo = VITALE.cbenef(indbvit).nbperdamo + 1
                            ' The period arrays are 1-based: ReDim Preserve grows them to the new
                            ' count, so the count is also the index of the last stored period.
                            ReDim Preserve VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo)
                            VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo) = SSVBuffer2Bloc(tbv)
                        End If
                    Case 106
                        VITALE.cbenef(indbvit).nbpercc = VITALE.cbenef(indbvit).nbpercc + 1
                        ReDim Preserve VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc)
                        VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc) = SSVBuffer2Bloc(tbv)
                        For i As Short = 0 To 3
                            If VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc).Fields(i) = "" Then
                            End If
                        Next
                    Case 107
                        VITALE.cbenef(indbvit).nbmutuelle = VITALE.cbenef(indbvit).nbmutuelle + 1

                        ReDim Preserve VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle)

                        VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle) = SSVBuffer2Bloc(tbv)

                        ' Mutual numbers are left-padded to 8 digits: "1234" becomes "00001234".
                        ' An empty value gives seven zeros, because the padding string holds only
                        ' seven.
                        If Len(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0)) < 8 Then
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0) = Right("0000000" & VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0), 8)
                        End If

                        ' The services field is kept only when its type is "7", and then it is cut
                        ' to 10 characters; for any other type it is blanked.
                        If VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_TYPSERVSTS) <> "7" Then
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = ""
                        ElseIf Len(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS)) > 10 Then
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = Left(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS), 10)
                        End If
                        For i As Short = 0 To 5
                            If VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(i) = "" Then
                            End If
                        Next
                    Case 108
                        ' The same 11-character rule as block 105 applies to mutual periods: such
                        ' a block resets nbpermutuelle instead of appending.
                        If Len(Trim(tbv)) = 11 Then
                            VITALE.cbenef(indbvit).nbpermutuelle = 0
                        Else
                            VITALE.cbenef(indbvit).nbpermutuelle = VITALE.cbenef(indbvit).nbpermutuelle + 1
                            ReDim Preserve VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle)
                            VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle) = SSVBuffer2Bloc(tbv)
                            For i As Short = 0 To 1
                                If VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle).Fields(i) = "" Then
                                End If
                            Next
                        End If
                    Case 109
                        VITALE.cbenef(indbvit).nbdonneescomp = VITALE.cbenef(indbvit).nbdonneescomp + 1
                        ReDim Preserve VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp)
                        VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp) = SSVBuffer2Bloc(tbv)
                        For i As Short = 0 To VITALE_COMPL_SERVICESSTS
                            If VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(i) = "" Then

                            End If
                        Next
                        ' Routing, domain and host identifier are kept only as a complete set. If
                        ' any one is empty, all three are blanked.
                        If VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_ROUTAGE) = "" Or VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_DOMAINE) = "" Or VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_IDENTHOTE) = "" Then
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_ROUTAGE) = ""
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_DOMAINE) = ""
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_IDENTHOTE) = ""

                        End If
                    Case 110 ' ligne vide de fin de bénéficiaire
                    ' rien
                    Case 111 ' donnees complémentaires
                        ' The count rises with each 111 block, but rufcomp holds only the latest
                        ' one.
                        VITALE.cbenef(indbvit).nbrufcomp = VITALE.cbenef(indbvit).nbrufcomp + 1
                        VITALE.cbenef(indbvit).rufcomp = SSVBuffer2Bloc(tbv)
                    ' An unknown type stops loading at once. Beneficiaries already read stay in
                    ' place, but the slot clearing and charger_donnees_vitale below are skipped.
                    Case Else ' arg ?!
                        teleservices_librairie.afficherPopUp("Id de bloc inconnu ?", PopupErreurType.INFORMATION, "")
                        Exit Sub
                End Select
            End If
        Next index
        ' indbvit becomes the first unused slot. With two beneficiaries it becomes 3, so slots 3
        ' to 19 are cleared. Because of this increment it is at least 1 at the test below.
        indbvit = indbvit + 1
        For index As Short = indbvit To 19
            ' Only the first FieldsCount entries of each leftover slot are blanked; the array is
            ' not resized.
            For i As Short = 0 To VITALE.benef(index).FieldsCount - 1
                VITALE.benef(index).Fields(i) = ""
            Next
            ' Each pass of this inner loop sets the same four counters to 0, so the leftover slots
            ' report no periods, mutuals or complementary data.
            For i As Short = 0 To NB_MAX_PERIODES_DROITS_AMO - 1
                VITALE.cbenef(index).nbrufcomp = 0
                VITALE.cbenef(index).nbpercc = 0
                VITALE.cbenef(index).nbdonneescomp = 0
                VITALE.cbenef(index).nbmutuelle = 0
            Next
        Next index
        If indbvit > 0 Then
            vitpresente = True
        End If
        ' Beneficiary 1 is the default selection; benec is shared with the other modules.
        benec = 1

        charger_donnees_vitale(benec)

    End Sub
    ''' <summary>
    ''' Builds assurecomp131 as a 14-field type-101 block from an insured block in the type-40
    ''' layout. Insured fields 0 and 1 keep their positions, fields 2 to 5 are left empty, insured
    ''' fields 2 to 8 shift to positions 6 to 12 (field 3 trimmed), and field 13 is empty.
    ''' VITALE.assure must hold at least nine fields.
    ''' </summary>
    Public Sub conversion40_101()

        ReDim assurecomp131.Fields(13)
        assurecomp131.FieldsCount = 14
        assurecomp131.Type = 101
        assurecomp131.Fields(0) = VITALE.assure.Fields(0)
        assurecomp131.Fields(1) = VITALE.assure.Fields(1)
        assurecomp131.Fields(2) = ""
        assurecomp131.Fields(3) = ""
        assurecomp131.Fields(4) = ""
        assurecomp131.Fields(5) = ""
        assurecomp131.Fields(6) = VITALE.assure.Fields(2)
        assurecomp131.Fields(7) = Trim(VITALE.assure.Fields(3))
        assurecomp131.Fields(8) = VITALE.assure.Fields(4)
        assurecomp131.Fields(9) = VITALE.assure.Fields(5)
        assurecomp131.Fields(10) = VITALE.assure.Fields(6)
        assurecomp131.Fields(11) = VITALE.assure.Fields(7)
        assurecomp131.Fields(12) = VITALE.assure.Fields(8)
        assurecomp131.Fields(13) = ""

    End Sub
    ''' <summary>
    ''' Copies beneficiary ben into PatientVitale(indpat); ben must be a loaded slot and indpat is
    ''' set by the caller. Both the patient and insured name pairs come from the beneficiary block.
    ''' The birth date is rebuilt from its first eight characters: 200102030000 gives Mid(7,2)="03",
    ''' Mid(5,2)="02" and Mid(1,4)="2001", hence "03/02/2001".
    ''' </summary>
    Public Sub charger_donnees_vitale(ByVal ben As Integer) 'choix de bénéficiaire

        identvit = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        PatientVitale(indpat).nom = VITALE.benef(ben).Fields(VITALE_NOM_PATRO)
        PatientVitale(indpat).prenom = VITALE.benef(ben).Fields(VITALE_PRENOM)
        PatientVitale(indpat).nomass = VITALE.benef(ben).Fields(VITALE_NOM_PATRO)
        PatientVitale(indpat).prenomass = VITALE.benef(ben).Fields(VITALE_PRENOM)
        PatientVitale(indpat).adresse = VITALE.benef(ben).Fields(VITALE_ADRESSE)
        PatientVitale(indpat).datenais = Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 1, 4)
        PatientVitale(indpat).numeroimm = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        PatientVitale(indpat).qualite = VITALE.benef(ben).Fields(VITALE_QUALITE)
        PatientVitale(indpat).typident = VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION)
    End Sub
    ''' <summary>
    ''' Doubles every apostrophe. For "O'Neil": the search from 1 finds position 2, which is not the
    ''' last character. Left gives "O'" and the suffix is "Neil", giving "O''Neil". The search then
    ''' restarts at 4, past the pair just made, so the inserted quote is never found again. Length
    ''' is bounded by the Int16 position.
    ''' </summary>
    Public Function normalizenomprenom(ByVal entree) As String

        Dim strtraite As String = entree
        Dim i As Int16
        Dim m_strNewName As String
        Dim m_strSuffix As String

        i = 1
        Do
            If InStr(i, strtraite, "'", CompareMethod.Text) = 0 Then Exit Do
            i = InStr(i, strtraite, "'", CompareMethod.Text)
            ' A final apostrophe returns at once with one more quote appended: "Jo'" gives "Jo''".
            ' Any earlier apostrophes have already been doubled by previous passes.
            If i = Len(strtraite) Then

                normalizenomprenom = strtraite & "'"

                Exit Function
            End If

            m_strNewName = Left(strtraite, i)
            m_strSuffix = Right(strtraite, Len(strtraite) - i)
            strtraite = m_strNewName & "'" & m_strSuffix
            i = i + 2
        Loop
        normalizenomprenom = strtraite

    End Function
    ''' <summary>
    ''' Parses a buffer of the form produced by SSVBloc2Buffer. The first six characters give the
    ''' numeric type, and each field is the text between two consecutive "&lt;#F&gt;" markers.
    ''' "000104&lt;#F&gt;A&lt;#F&gt;B&lt;#F&gt;" yields Type 104 with fields "A" and "B". Text after
    ''' the last marker, such as Chr(0) padding, is dropped. A buffer without markers gives zero
    ''' fields with Fields(0) allocated.
    ''' </summary>
    Public Function SSVBuffer2Bloc(ByVal buf As String) As SSVBloc

        ' The function's return variable is filled field by field, so it is reset first to avoid
        ' any stale Type or Fields.
        SSVBuffer2Bloc.Type = 0
        ReDim SSVBuffer2Bloc.Fields(0)
        SSVBuffer2Bloc.FieldsCount = 0

        ' Extraction de l'ID du bloc
        SSVBuffer2Bloc.Type = CInt(Val(Left(buf, 6)))

        Dim ptr1 As Integer
        Dim ptr2 As Integer

        ptr1 = InStr(buf, "<#F>", CompareMethod.Text)
        If ptr1 <> 0 Then
            Do
                ' The search restarts just past the current marker. Each marker therefore closes
                ' one field and opens the next, and the trailing marker only closes.
                ptr2 = InStr(ptr1 + Len("<#F>"), buf, "<#F>", CompareMethod.Text)
                If ptr2 = 0 Then Exit Do
                ReDim Preserve SSVBuffer2Bloc.Fields(SSVBuffer2Bloc.FieldsCount)
                SSVBuffer2Bloc.Fields(SSVBuffer2Bloc.FieldsCount) = Mid(buf, ptr1 + Len("<#F>"), ptr2 - (ptr1 + Len("<#F>")))
                SSVBuffer2Bloc.FieldsCount = SSVBuffer2Bloc.FieldsCount + 1
                ptr1 = ptr2
            Loop
        End If

    End Function
    ''' <summary>
    ''' Compares the installed FISISV library's version number with 33370. Below that, the start-up
    ''' message is shown and LibererResourcesAvantFermeture is called. FISISV_STS_InitLIB is called
    ''' after the check.
    ''' </summary>
    Public Sub initialiserLectureCartes()

        Dim version As Integer

        version = FISISV_VersionNumber()
        If version < 33370 Then
            Cursor.Current = Cursors.Default
            teleservices_librairie.afficherPopUp("DEMARRAGE IMPOSSIBLE : " & vbCrLf & vbCrLf & "Le fichier FISISV32.DLL installé sur votre système n'est pas de la bonne version. (" & version & ")" & vbCrLf & "Une version 3.70/32 bits (ou supérieure) est nécessaire au bon fonctionnement" & vbCrLf & "de votre version de TransCAM.", PopupErreurType.INFORMATION, "")
            LibererResourcesAvantFermeture()
        End If
        FISISV_STS_InitLIB()

    End Sub
    ''' <summary>
    ''' Resolves the reader names for the two cards and stores them in G_resCPS and G_resVitale as
    ''' well as the ByRef arguments. Serial hints come from the ini file Filenameini: "serial" feeds
    ''' both readers, and "serialCPS" or "serialVitale" override it. GetDefaultCards detects readers
    ''' from those hints. With detectionAutoLecteurs=1 the detected names are used directly;
    ''' otherwise the ini keys rescps and resvitale take precedence.
    ''' </summary>
    Public Sub getCards(ByRef CPS As String, ByRef Vitale As String)
        Dim res As Integer
        Dim buf As String = Space(255)
        Dim scps As String = ""
        Dim svitale As String = ""
        Dim rescps As String
        Dim resvitale As String

        ' GetPrivateProfileString returns the number of characters copied, so Left(buf, res)
        ' strips the space padding. A return of 0 means the key was missing or empty, and the
        ' current value is kept.
        res = GetPrivateProfileString("general", "serial", "", buf, 255, Filenameini)
        If res > 0 Then
            scps = Left(buf, res)
            svitale = scps
        End If
        res = GetPrivateProfileString("general", "serialCPS", "", buf, 255, Filenameini)
        If res > 0 Then
            scps = Left(buf, res)
        End If
        res = GetPrivateProfileString("general", "serialVitale", "", buf, 255, Filenameini)
        If res > 0 Then
            svitale = Left(buf, res)
        End If

        rescps = ""
        resvitale = ""

        GetDefaultCards(rescps, resvitale, scps, svitale)

        'les cartes sont reconnues toutes seules, on va utiliser leur retour

        If GetPrivateProfileInt("general", "detectionAutoLecteurs", 0, Filenameini) = 1 Then
            G_resCPS = rescps
            G_resVitale = resvitale
            cpsNonTrouvee = False
            vitaleNonTrouvee = False
        Else
            'si on ne la trouve pas, on regarde s'il y a une valeur par défaut
            buf = Space(255)
            ' The detected name is passed as the default, so a missing key still yields the
            ' detected name through buf.
            res = GetPrivateProfileString("general", "rescps", rescps, buf, 250, Filenameini)
            If res = 0 Then
                G_resCPS = rescps
            Else
                G_resCPS = Left(buf, res)
            End If

            'pareil pour la vitale
            res = GetPrivateProfileString("general", "resvitale", resvitale, buf, 250, Filenameini)
            If res = 0 Then
                G_resVitale = resvitale
                vitaleNonTrouvee = False
            Else
                G_resVitale = Left(buf, res)
                vitaleNonTrouvee = False
            End If
        End If

        CPS = G_resCPS
        Vitale = G_resVitale
    End Sub

    ''' <summary>
    ''' Inverse of SSVBuffer2Bloc. The type is written as six digits, each field is prefixed with
    ''' "&lt;#F&gt;", and a closing marker is appended. Type 4 with fields "A" and "B" gives
    ''' "000004&lt;#F&gt;A&lt;#F&gt;B&lt;#F&gt;". The round trip holds as long as no field contains
    ''' "&lt;#F&gt;".
    ''' </summary>
    Public Function SSVBloc2Buffer(ByVal pBloc As SSVBloc) As String
        Dim chaine As String
        Dim i As Int16

        chaine = Format(pBloc.Type, "000000")

        For i = 0 To pBloc.FieldsCount - 1
            chaine = chaine & "<#F>" & pBloc.Fields(i)
        Next
        chaine = chaine & "<#F>"
        SSVBloc2Buffer = chaine
    End Function
    Public Sub charger_fds_patient()
    End Sub
    Public Sub charger_sup_assure()

        Dim tempon As Integer

        tempon = benec

    End Sub
    ''' <summary>
    ''' Turns a numeric AAAAMMJJ string into JJ/MM/AAAA, so "20010203" gives "03/02/2001".
    ''' Non-numeric input, or input shorter than six characters, is returned unchanged.
    ''' </summary>
    Public Function cvdatejjmmaaaaDMP(ByVal dateentree As String) As String


        If IsNumeric(dateentree) And Len(dateentree) >= 6 Then
            cvdatejjmmaaaaDMP = Mid(dateentree, 7, 2) & "/" & Mid(dateentree, 5, 2) & "/" & Mid(dateentree, 1, 4)
        Else
            cvdatejjmmaaaaDMP = dateentree
        End If

    End Function
    ''' <summary>
    ''' Decides whether a beneficiary counts as covered even though the card lists mutual blocks
    ''' without any mutual period. It requires a regime of at least 91 after zerosivide, nbmut not
    ''' 0, and nbpermut at most 0. A quality-06 beneficiary born more than 5844 days before
    ''' globdatderprest is then excluded. Within those cases, regimes 91 to 96 qualify, as does 99
    ''' with centre 609, or with centre 613 and caisse 281 or 441.
    ''' </summary>
    Public Function casspecialsansperiode(ByRef nbpermut, ByRef nbmut, ByRef regime, ByRef indb) As Boolean

        casspecialsansperiode = False
        If zerosivide(regime) >= 91 Then
            If nbmut <> 0 Then
                If nbpermut <= 0 Then
                    ' on regarde s'il s'agit d'un cas special auquel on ne va pas donner de périodes
                    ' CMU contributif
                    If Format(VITALE.benef(indb).Fields(VITALE_QUALITE), "00") = "06" Then
                        If IsDate(cvdatejjmmaaaaDMP(VITALE.benef(indb).Fields(VITALE_DATE_NAISSANCE))) Then
                            ' Leaving here returns the False set at the start, whatever the
                            ' regime.
                            If DateDiff(DateInterval.Day, CDate(cvdatejjmmaaaaDMP(VITALE.benef(indb).Fields(VITALE_DATE_NAISSANCE))), globdatderprest) > 5844 Then Exit Function
                        End If
                    End If
                    Select Case regime
                        Case 91 To 96
                            casspecialsansperiode = True
                        Case 99
                            ' The padded code strings, such as "0609", are compared with numbers
                            ' here, so VB converts them and "0609" equals 609.
                            If VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 609 Then casspecialsansperiode = True
                            If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = 281 And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 613 Then casspecialsansperiode = True
                            If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = 441 And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = 613 Then casspecialsansperiode = True
                    End Select
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Same reshaping as cvdatejjmmaaaaDMP but needs at least eight characters; shorter or
    ''' non-numeric input comes back unchanged.
    ''' </summary>
    Public Function cvdatejjmmaaaa(ByVal dateentree As String) As String


        If IsNumeric(dateentree) And Len(dateentree) >= 8 Then
            cvdatejjmmaaaa = Mid(dateentree, 7, 2) & "/" & Mid(dateentree, 5, 2) & "/" & Mid(dateentree, 1, 4)
        Else
            cvdatejjmmaaaa = dateentree
        End If

    End Function
    ''' <summary>
    ''' Returns "O" or "N" for complementary coverage of beneficiary indicebenef. For reading types
    ''' 0 to 2: AME gives "O", then casspecialsansperiode gives "O". Next, if mutual periods from
    ''' block 108 exist, the result is "O" when date_reference_AMO falls in one of them. Otherwise
    ''' the complementary blocks 109 are checked against dateReferenceAMC. For other reading types,
    ''' the mutual periods stored inside the beneficiary's own fields are scanned.
    ''' </summary>
    Public Function voirdroitscomp(ByVal indicebenef As Integer, ByVal date_reference_AMO As Date, ByVal en_AME As Boolean, Optional ByVal dateReferenceAMC As Date = Nothing) As String

        Dim ch As String
        Dim dbmut As Date
        Dim dfmut As Date
        Dim i As Int16
        Dim NBMUTUEL As Int16
        Dim NbLigneBenef As Int16
        Dim A_DROITS_MUTUELLE As Boolean

        ' An omitted Date argument equals Nothing, the minimum date, and is replaced by
        ' date_de_reference_AMC.
        If dateReferenceAMC = Nothing Then dateReferenceAMC = date_de_reference_AMC

        ch = VITALE.benef(indicebenef).Fields(VITALE_COMPL_OUVERTURE_DROITS)
        voirdroitscomp = ch
        If VITALE_TYPE_LECTURE = 2 Or VITALE_TYPE_LECTURE = 1 Or VITALE_TYPE_LECTURE = 0 Then
            ' si le type de lecteur utilise la "norme" 1.4, cette donnée complémentaire ne sera pas remplie. Il faut donc la recalculer
            If en_AME Then
                voirdroitscomp = "O"
            Else
                If casspecialsansperiode(VITALE.cbenef(indicebenef).nbpermutuelle, VITALE.cbenef(indicebenef).nbmutuelle, VITALE.assure.Fields(VITALE_CODE_REGIME), indicebenef) Then
                    voirdroitscomp = "O"
                ElseIf VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then 'on utilise automatiquement le bloc 136
                    For i = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                        ' Period dates are stored as AAAAMMJJ and reshaped to JJ/MM/AAAA for
                        ' IsDate and CDate. A period with an unreadable start or end makes the
                        ' whole answer "N" at once rather than being skipped.
                        ch = Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                        If Not IsDate(ch) Then
                            voirdroitscomp = "N"
                            Exit Function
                        End If
                        dbmut = CDate(ch)
                        ch = Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).perdmut(i).Fields(VITALE_MUT_FINDROITS), 1, 4)
                        If Not IsDate(ch) Then
                            voirdroitscomp = "N"
                            Exit Function
                        End If
                        dfmut = CDate(ch)
                        ' DateDiff(ref, start) <= 0 means the period starts on or before the
                        ' reference date, and DateDiff(ref, end) >= 0 means it ends on or after
                        ' it. For reference 15/03/2020 and period 01/01/2020 to 31/12/2020, the
                        ' values are -74 and 291, so the result is "O".
                        If DateDiff(DateInterval.Day, date_reference_AMO, dbmut) <= 0 And DateDiff(DateInterval.Day, date_reference_AMO, dfmut) >= 0 Then
                            voirdroitscomp = "O"
                            Exit Function
                        End If
                    Next
                    If A_DROITS_MUTUELLE = False Then voirdroitscomp = "N"
                Else
                    ' The block-109 periods are tested against dateReferenceAMC, whereas the
                    ' block-108 periods above use date_reference_AMO.
                    NbLigneBenef = VITALE.cbenef(indicebenef).nbdonneescomp

                    For i = 1 To NbLigneBenef
                        ch = Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_DEBUTVALID), 1, 4)
                        If Not IsDate(ch) Then
                            voirdroitscomp = "N"
                            Exit Function
                        End If
                        dbmut = CDate(ch)
                        ch = Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 7, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 5, 2) & "/" & Mid(VITALE.cbenef(indicebenef).donneescomp(i).Fields(VITALE_COMPL_FINVALID), 1, 4)
                        If Not IsDate(ch) Then
                            voirdroitscomp = "N"
                            Exit Function
                        End If
                        dfmut = CDate(ch)
                        If DateDiff(DateInterval.Day, dateReferenceAMC, dbmut) <= 0 And DateDiff(DateInterval.Day, dateReferenceAMC, dfmut) >= 0 Then
                            voirdroitscomp = "O"
                            Exit Function
                        End If
                    Next
                    voirdroitscomp = "N"
                End If
            End If
        ElseIf VITALE_TYPE_LECTURE = 0 Then
            voirdroitscomp = ch
        Else 'la sesam vitale ne met pas à jour cette donnée complémentaire. Il faut donc la recalculer v1 boucle sur les bénéficiaires à ajouter 
            NBMUTUEL = Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))
            ' Beneficiary fields hold the AMO period count n at VITALE_NOMBRE_PERIODES_DROITS_AMO,
            ' then 2n dates, then the mutual period count at offset 1+2n.
            NBMUTUEL = Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO + 1 + 2 * Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))))

            If NBMUTUEL = 0 Then
                voirdroitscomp = "N"

                Exit Function
            End If

            Dim indmaxmut As Int16
            ' This is the position of the first mutual start date. With n=2 and the count at k,
            ' AMO dates fill k+1 to k+4, the mutual count is at k+5, and indmaxmut is k+(2*2+1)+1
            ' = k+6.
            indmaxmut = VITALE_NOMBRE_PERIODES_DROITS_AMO + (2 * (Val(VITALE.benef(indicebenef).Fields(VITALE_NOMBRE_PERIODES_DROITS_AMO))) + 1) + 1

            ' Each pass reads one start date at i and its end date at i+1. With NBMUTUEL=2 the
            ' loop visits k+6 and k+8.
            For i = indmaxmut To indmaxmut + (2 * NBMUTUEL) - 2 Step 2
                If VITALE.benef(indicebenef).Fields(i) = "" Then
                End If

                A_DROITS_MUTUELLE = True ' ajout pour filtrer les cas particuliers
                ' The flag is recomputed on every pass. A CMU contract number, or a quality-06
                ' beneficiary older than 5844 days measured to Now, blocks the regime-99 shortcut
                ' below.
                If VITALE.benef(indicebenef).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU Or VITALE.benef(indicebenef).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS Then
                    A_DROITS_MUTUELLE = False
                End If
                If Format(VITALE.benef(indicebenef).Fields(VITALE_QUALITE), "00") = "06" Then
                    If IsDate(cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(VITALE_DATE_NAISSANCE))) Then
                        If DateDiff(DateInterval.Day, CDate(cvdatejjmmaaaa(VITALE.benef(indicebenef).Fields(VITALE_DATE_NAISSANCE))), Now) > 5844 Then
                            A_DROITS_MUTUELLE = False
                        End If
                    End If
                End If
                If A_DROITS_MUTUELLE = True Then
                    ' Regimes 91 to 96 fall through to the date check. For regime 99, centre 0609,
                    ' or centre 0613 with caisse 281 or 441, gives "O" without reading dates.
                    Select Case VITALE.benef(indicebenef).Fields(VITALE_CODE_REGIME)
                        Case "91" To "96"
                        Case "99"
                            Select Case VITALE.benef(indicebenef).Fields(VITALE_CENTRE_GESTIONNAIRE).PadLeft(4, "0"c)
                                Case "0609"
                                    voirdroitscomp = "O"
                                    Exit Function
                                Case "0613"
                                    If VITALE.benef(indicebenef).Fields(VITALE_CAISSE_GESTIONNAIRE).PadLeft(3, "0"c) = "281" Then
                                        voirdroitscomp = "O"
                                        Exit Function
                                    End If
                                    If VITALE.benef(indicebenef).Fields(VITALE_CAISSE_GESTIONNAIRE).PadLeft(3, "0"c) = "441" Then
                                        voirdroitscomp = "O"
                                        Exit Function
                                    End If
                            End Select
                    End Select
                End If
                ' A start date shorter than eight characters cannot be reshaped, so the answer is
                ' "N".
                If Len(VITALE.benef(indicebenef).Fields(i)) < 8 Then
                    voirdroitscomp = "N"
                    Exit Function
                End If
                ch = Mid(VITALE.benef(indicebenef).Fields(i), 7, 2) & "/" & Mid(VITALE.benef(indicebenef).Fields(i), 5, 2) & "/" & Mid(VITALE.benef(indicebenef).Fields(i), 1, 4)
                If Not IsDate(ch) Then
                    voirdroitscomp = "N"
                    Exit Function
                End If
                dbmut = CDate(ch)
                ch = Mid(VITALE.benef(indicebenef).Fields(i + 1), 7, 2) & "/" & Mid(VITALE.benef(indicebenef).Fields(i + 1), 5, 2) & "/" & Mid(VITALE.benef(indicebenef).Fields(i + 1), 1, 4)
                If Not IsDate(ch) Then
                    voirdroitscomp = "N"
                    Exit Function
                End If
                dfmut = CDate(ch)

                If DateDiff(DateInterval.Day, date_reference_AMO, dbmut) <= 0 And DateDiff(DateInterval.Day, date_reference_AMO, dfmut) >= 0 Then
                    voirdroitscomp = "O"
                    Exit Function
                End If
            Next
            voirdroitscomp = "N"

        End If

    End Function

    ''' <summary>
    ''' Stands in for FISISV_RecupStruct with the same arguments. With ModeLecteurSV = 0 the call
    ''' passes straight through. Otherwise it replays struct140, which is 1-based, from a 0-based
    ''' index: index 0 returns struct140(1). The buffer is rebuilt by SSVBloc2Buffer and the block
    ''' type is returned. Past nbstruct140 it returns -4, so loops that stop on a negative return
    ''' end there.
    ''' </summary>
    Public Function MyVerySpecial_RecupStruct(ByVal iIndex As Integer, ByRef pbuf As String, ByVal lbuf As Integer) As Integer
        Dim typeBloc As Integer

        If ModeLecteurSV = 0 Then 'mode cast simulator
            MyVerySpecial_RecupStruct = FISISV_RecupStruct(iIndex, pbuf, lbuf)
        Else
            If iIndex + 1 > nbstruct140 Then
                MyVerySpecial_RecupStruct = -4
            Else

                typeBloc = struct140(iIndex + 1).Type
                pbuf = SSVBloc2Buffer(struct140(iIndex + 1))
                MyVerySpecial_RecupStruct = struct140(iIndex + 1).Type
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads every block until FISISV_RecupStruct returns 0 or less. Types 101 and 40 are rewritten
    ''' into seven-field type-4 blocks, and types 104 and 41 into type-5 blocks with 16 and 13
    ''' fields; other types are skipped. Results are appended to struct140 from index 1, with
    ''' nbstruct140 as the count, for MyVerySpecial_RecupStruct to replay.
    ''' </summary>
    Public Sub StockerStruct140()
        Dim buf As String
        Dim ind As Short
        Dim res As Integer
        Dim blocLu As SSVBloc
        Dim ssvblocSesam As SSVBloc

        buf = Space(65000)
        ind = 0
        nbstruct140 = 0

        ReDim struct140(0)
        Do
            tbv = New String(Chr(0), SSVTAILLEBUFFER)
            res = FISISV_RecupStruct(ind, tbv, SSVTAILLEBUFFER)

            ' ind is advanced before the result is checked, so each call asks for the next block
            ' index whatever the outcome.
            ind = ind + 1
            If res > 0 Then
                blocLu = SSVBuffer2Bloc(tbv)

                Select Case blocLu.Type
                    Case 101
                        ssvblocSesam.Type = 4
                        ssvblocSesam.FieldsCount = 7
                        ' ReDim without Preserve allocates a fresh array, so blocks already stored
                        ' in struct140 keep their own fields while ssvblocSesam is reused.
                        ReDim ssvblocSesam.Fields(6)
                        ssvblocSesam.Fields(0) = "A"
                        ssvblocSesam.Fields(2) = blocLu.Fields(7)
                        ssvblocSesam.Fields(1) = blocLu.Fields(8)
                        ssvblocSesam.Fields(3) = Format(blocLu.Fields(9), "#0")
                        ssvblocSesam.Fields(4) = Format(blocLu.Fields(10), "##0")
                        ssvblocSesam.Fields(5) = Format(blocLu.Fields(11), "###0")
                        ssvblocSesam.Fields(6) = blocLu.Fields(12)
                        nbstruct140 = nbstruct140 + 1
                        ReDim Preserve struct140(nbstruct140)
                        struct140(nbstruct140) = ssvblocSesam

                    Case 104

                        ssvblocSesam.Type = 5
                        ssvblocSesam.FieldsCount = 16
                        ReDim ssvblocSesam.Fields(15)

                        ssvblocSesam.Fields(0) = blocLu.Fields(0)
                        ssvblocSesam.Fields(1) = blocLu.Fields(1)
                        ssvblocSesam.Fields(2) = blocLu.Fields(2)
                        ' Address fields 3 to 7 are trimmed, joined with single spaces, cut to 160
                        ' characters and trimmed again, so empty lines leave no trailing spaces.
                        ssvblocSesam.Fields(3) = Trim(Left(Trim(blocLu.Fields(3)) & " " & Trim(blocLu.Fields(4)) & " " & Trim(blocLu.Fields(5)) & " " & Trim(blocLu.Fields(6)) & " " & Trim(blocLu.Fields(7)), 160))
                        ssvblocSesam.Fields(4) = blocLu.Fields(11)
                        ssvblocSesam.Fields(5) = blocLu.Fields(12)
                        ssvblocSesam.Fields(6) = Format(blocLu.Fields(13), "#0")
                        ' The fixed "N" and "0" and the empty fields 9 to 12 fill the type-5
                        ' positions this source block has no data for; the 41 case below uses the
                        ' same values.
                        ssvblocSesam.Fields(7) = "N"
                        ssvblocSesam.Fields(8) = "0"
                        ssvblocSesam.Fields(9) = ""
                        ssvblocSesam.Fields(10) = ""
                        ssvblocSesam.Fields(11) = ""
                        ssvblocSesam.Fields(12) = ""

                        ssvblocSesam.Fields(13) = blocLu.Fields(8)
                        ssvblocSesam.Fields(14) = blocLu.Fields(9)
                        ssvblocSesam.Fields(15) = blocLu.Fields(10)

                        nbstruct140 = nbstruct140 + 1
                        ReDim Preserve struct140(nbstruct140)
                        struct140(nbstruct140) = ssvblocSesam
                    Case 40
                        ssvblocSesam.Type = 4
                        ssvblocSesam.FieldsCount = 7
                        ReDim ssvblocSesam.Fields(6)
                        ssvblocSesam.Fields(0) = blocLu.Fields(2)
                        ssvblocSesam.Fields(1) = blocLu.Fields(3)
                        ssvblocSesam.Fields(2) = blocLu.Fields(4)
                        ssvblocSesam.Fields(3) = Format(blocLu.Fields(5), "#0")
                        ssvblocSesam.Fields(4) = Format(blocLu.Fields(6), "##0")
                        ssvblocSesam.Fields(5) = Format(blocLu.Fields(7), "###0")
                        ssvblocSesam.Fields(6) = blocLu.Fields(8)
                        nbstruct140 = nbstruct140 + 1
                        ReDim Preserve struct140(nbstruct140)
                        struct140(nbstruct140) = ssvblocSesam
                    Case 41

                        ssvblocSesam.Type = 5
                        ssvblocSesam.FieldsCount = 13
                        ReDim ssvblocSesam.Fields(12)

                        ssvblocSesam.Fields(0) = blocLu.Fields(0)
                        ssvblocSesam.Fields(1) = blocLu.Fields(1)
                        ssvblocSesam.Fields(2) = blocLu.Fields(2)
                        ssvblocSesam.Fields(3) = blocLu.Fields(3)
                        ssvblocSesam.Fields(4) = blocLu.Fields(4)
                        ssvblocSesam.Fields(5) = blocLu.Fields(5)
                        ssvblocSesam.Fields(6) = Format(blocLu.Fields(6), "#0")
                        ssvblocSesam.Fields(7) = "N"
                        ssvblocSesam.Fields(8) = "0"
                        ssvblocSesam.Fields(9) = ""
                        ssvblocSesam.Fields(10) = ""
                        ssvblocSesam.Fields(11) = ""
                        ssvblocSesam.Fields(12) = ""

                        nbstruct140 = nbstruct140 + 1
                        ReDim Preserve struct140(nbstruct140)
                        struct140(nbstruct140) = ssvblocSesam

                End Select

            End If
        Loop Until res <= 0
    End Sub
    ''' <summary>
    ''' Replaces each of the fourteen listed two-character sequences starting with Chr(195), which
    ''' are how UTF-8 accented letters appear when read one byte per character, with the single
    ''' accented letter. Each nested RemplacerChaine handles one letter.
    ''' </summary>
    Function Belgium_UTF8_to_ASCII(ByVal p As String) As String


        Belgium_UTF8_to_ASCII = RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(RemplacerChaine(p, Chr(195) & Chr(169), "é"), Chr(195) & Chr(168), "è"), Chr(195) & Chr(160), "à"), Chr(195) & Chr(185), "ù"), Chr(195) & Chr(162), "â"), Chr(195) & Chr(170), "ê"), Chr(195) & Chr(174), "î"), Chr(195) & Chr(180), "ô"), Chr(195) & Chr(187), "û"), Chr(195) & Chr(164), "ä"), Chr(195) & Chr(171), "ë"), Chr(195) & Chr(175), "ï"), Chr(195) & Chr(182), "ö"), Chr(195) & Chr(188), "ü")

    End Function

    ''' <summary>
    ''' Builds the result left to right. Everything before a match is copied, nouveau is appended,
    ''' and the search continues after the match in the remainder. The inserted text is never
    ''' rescanned, so a nouveau containing ancien does not cause repeated replacement. Matching is
    ''' case-insensitive through CompareMethod.Text. Example: ("a-b-c", "-", "+") gives "a+b+c".
    ''' </summary>
    Function RemplacerChaine(ByVal chaine As String, ByVal ancien As String, ByVal nouveau As String) As String
        Dim i As Integer 'position
        Dim reste As String 'chaine restante

        reste = chaine
        RemplacerChaine = ""
        Do
            i = InStr(reste, ancien, CompareMethod.Text)
            If i <> 0 Then
                RemplacerChaine = RemplacerChaine & Left(reste, i - 1)
                RemplacerChaine = RemplacerChaine & nouveau
                ' The remainder keeps Len(reste) - (i - 1) - Len(ancien) characters, which is
                ' everything after the matched text.
                reste = Right(reste, Len(reste) - i + 1 - Len(ancien))
            Else
                RemplacerChaine = RemplacerChaine & reste
            End If
        Loop While i > 0

    End Function
End Module
