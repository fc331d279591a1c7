' Reads the Vitale card blocks one by one through FISISV_RecupStruct into the shared VITALE
' structure. It then picks the beneficiary that matches the patient described in patientxml and
' loads that beneficiary into the care form. Block 0 must be the insured block. Each beneficiary
' block after it opens a new slot in VITALE.benef, and the blocks 105 to 111 read after it attach
' to that latest beneficiary in VITALE.cbenef, so card order decides ownership. ok_lire_vitale_xml
' holds the matching rules, and choixbenvit is shown when nothing matches; inixml reads the XML
' file path and enables txml, while gtimerxml decides when gficxml may run.
Option Compare Text

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Xml
Partial Module trfsexml

    '---------------------XML Carte Vitale--------------------
    Public Sub charger_carte_vitale_xml()

        'lecture de la carte vitale pour charger les données

        Dim dernign As Short

        Dim identvit As Integer
        Dim tampmat As String
        Dim mess As String
        Dim ind As Short
        Dim tertaire As Integer
        ' indbvit both counts beneficiary blocks and names the slot that later sub-blocks attach
        ' to; it restarts at 0 so the first beneficiary lands in slot 1.
        indbvit = 0
        initSTSfds()

        ' At most 100 blocks are requested; a negative return, which TrapError sees first, ends
        ' the read early.
        For identvit = 0 To 99

            If identvit = 0 Then
                ' The buffer is refilled with 64000 spaces before each call so a shorter block
                ' keeps no text from the previous one; the same size is passed to the call.
                tbv = New String(" "c, 64000)

                ret = FISISV_RecupStruct(identvit, tbv, 64000)
                TrapError(ret)
                ' The first block must be the insured block; any other id aborts the whole load
                ' with a message before any beneficiary is read.
                If ret = VITALE_NO_BLOC_ASSURE Then
                    VITALE.assure = SSVBuffer2Bloc(tbv)
                    ' The work accident and family AMO blocks are emptied here so a card without
                    ' block 103 or 102 keeps no values from the card read before.
                    VITALE.accidenttravail.Type = 0
                    ReDim VITALE.accidenttravail.Fields(0)
                    VITALE.accidenttravail.FieldsCount = 0
                    VITALE.amofamille.Type = 0
                    ReDim VITALE.amofamille.Fields(0)
                    VITALE.amofamille.FieldsCount = 0
                    If VITALE_NO_BLOC_ASSURE = 40 And Not lecteurunquarante Then
                        conversion40_101()
                    End If
                Else
                    MsgBox("Pas de 4 ??  " & Str(VITALE_NO_BLOC_ASSURE))
                    Exit Sub
                End If
                If ret < 0 Then
                    Exit For
                End If
            Else
                tbv = New String(" "c, 64000)
                ret = FISISV_RecupStruct(identvit, tbv, 64000)
                TrapError(ret)
                If ret < 0 Then
                    Exit For
                Else
                    Select Case ret
                        ' Each beneficiary block opens a new slot and zeroes its sub-block
                        ' counters, so the period, mutual and complementary blocks that follow are
                        ' counted from 1 for that beneficiary.
                        Case VITALE_NO_BLOC_BENEFICIAIRE
                            indbvit = indbvit + 1
                            VITALE.benef(indbvit) = SSVBuffer2Bloc(tbv)
                            controle_donnees_vitale(indbvit)
                            If VITALE.benef(indbvit).Fields(VITALE_NIR_CERTIFIE) <> "" Then
                            End If
                            VITALE.cbenef(indbvit).nbperdamo = 0
                            VITALE.cbenef(indbvit).nbpercc = 0
                            VITALE.cbenef(indbvit).nbmutuelle = 0
                            VITALE.cbenef(indbvit).nbpermutuelle = 0
                            VITALE.cbenef(indbvit).nbdonneescomp = 0
                            VITALE.cbenef(indbvit).nbrufcomp = 0
                            ' With a beneficiary block id of 41, conversionmutuelle131140 runs
                            ' only when field 7 holds non-blank text.
                            If ret = 41 Then
                                If Trim(VITALE.benef(indbvit).Fields(7)) <> "" Then
                                    conversionmutuelle131140(indbvit)
                                End If
                            End If
                        Case 102
                            VITALE.amofamille = SSVBuffer2Bloc(tbv)
                        Case 103
                            VITALE.accidenttravail = SSVBuffer2Bloc(tbv)
                            ' ret now holds field 0 of the accident block instead of the block id;
                            ' the loop goes on because the next call overwrites it.
                            ret = VITALE.accidenttravail.Fields(0)
                        Case 105
                            ' A buffer that trims to 11 characters is taken as a period block
                            ' without data, so the count is reset to 0 instead of adding an entry.
                            If Len(Trim(tbv)) = 11 Then
                                VITALE.cbenef(indbvit).nbperdamo = 0
                            Else
                                VITALE.cbenef(indbvit).nbperdamo = VITALE.cbenef(indbvit).nbperdamo + 1
                                ' Lists are 1-based: the array grows to the new count while
                                ' keeping earlier entries, and the block goes at that index,
                                ' leaving slot 0 unused; e.g. the second period block makes
                                ' nbperdamo 2 and lands in perdamo(2).
                                ReDim Preserve VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo)
                                VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo) = SSVBuffer2Bloc(tbv)
                            End If
                        Case 106
                            VITALE.cbenef(indbvit).nbpercc = VITALE.cbenef(indbvit).nbpercc + 1
                            ReDim Preserve VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc)
                            VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc) = SSVBuffer2Bloc(tbv)
                            For dernign = 0 To 3
                                mess = VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc).Fields(dernign)
                            Next

                        Case 107
                            VITALE.cbenef(indbvit).nbmutuelle = VITALE.cbenef(indbvit).nbmutuelle + 1
                            ReDim Preserve VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle)
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle) = SSVBuffer2Bloc(tbv)
                            If Len(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0)) < 8 Then
                                ' Field 0 is left-padded with zeros to 8 characters: "12345"
                                ' becomes "000000012345", and Right keeps "00012345".
                                VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0) = Right("0000000" & VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0), 8)
                            End If
                            For dernign = 0 To 5
                                mess = VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(dernign)
                            Next

                        Case 108
                            If Len(Trim(tbv)) = 11 Then
                                VITALE.cbenef(indbvit).nbpermutuelle = 0
                            Else
                                VITALE.cbenef(indbvit).nbpermutuelle = VITALE.cbenef(indbvit).nbpermutuelle + 1
                                ReDim Preserve VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle)
                                VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle) = SSVBuffer2Bloc(tbv)
                                For dernign = 0 To 1
                                    mess = VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle).Fields(dernign)
                                Next
                            End If
                        Case 109
                            VITALE.cbenef(indbvit).nbdonneescomp = VITALE.cbenef(indbvit).nbdonneescomp + 1
                            ReDim Preserve VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp)
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp) = SSVBuffer2Bloc(tbv)
                            For dernign = 0 To 11
                                mess = VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(dernign)
                            Next

                        ' Block 110 is accepted but not stored.
                        Case 110
                        Case 111
                            ' Unlike the other lists, rufcomp holds a single block, so a later 111
                            ' block replaces the earlier one while nbrufcomp still counts both.
                            VITALE.cbenef(indbvit).nbrufcomp = VITALE.cbenef(indbvit).nbrufcomp + 1
                            VITALE.cbenef(indbvit).rufcomp = SSVBuffer2Bloc(tbv)

                        Case Else
                            ' An unknown block id stops the load at once, leaving VITALE partly
                            ' filled and no beneficiary chosen.
                            MsgBox("Id de bloc inconnu ?")
                            Exit Sub
                    End Select
                End If
            End If
        Next
        ' From here indbvit is the beneficiary count plus one; e.g. two beneficiaries give 3,
        ' which is why the tests below use indbvit > rangsv and ind up to indbvit - 1.
        indbvit = indbvit + 1
        If indbvit = 0 Then
            If ok_lire_vitale_xml(0) Then
                vitpresente = True
                benec = 1
                charger_donnees_vitale(benec)
            Else
                choixbenvit.ShowDialog()
            End If
        Else
            ' A non-zero rangsv picks a beneficiary rank directly when the card has that many
            ' beneficiaries; it is still checked against the patient data, and this path never
            ' asks about a third-party accident.
            If patientxml.rangsv <> 0 And indbvit > patientxml.rangsv Then
                If ok_lire_vitale_xml(patientxml.rangsv) Then
                    vitpresente = True
                    benec = patientxml.rangsv
                    charger_donnees_vitale(patientxml.rangsv)
                    'gestion automatique des demande des tp des caisses qui le permettent
                    rechercher_patient_vitale(patientxml.rangsv)
                    ' A CMU contract number in the complementary field ticks both third-party
                    ' payment boxes; boxes already ticked are left alone.
                    If VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS Then
                        If Formsoin.tpamo.CheckState = 0 Then
                            Formsoin.tpamo.CheckState = 1
                        End If
                        If Formsoin.tpcomp.CheckState = 0 Then
                            Formsoin.tpcomp.CheckState = 1
                        End If
                    End If
                    ' The DoEvents loop lets the form process pending messages from the changes
                    ' above before returning.
                    For dernign = 1 To 100
                        Application.DoEvents()
                    Next
                    Exit Sub
                Else
                    choixbenvit.ShowDialog()
                End If
            Else
                ' Without a usable rank, beneficiaries are tried in card order and the first one
                ' that ok_lire_vitale_xml accepts is loaded; with no patient criteria that is
                ' beneficiary 1.
                For ind = 1 To indbvit - 1
                    If ok_lire_vitale_xml(ind) Then
                        vitpresente = True
                        benec = ind
                        charger_donnees_vitale(benec)
                        rechercher_patient_vitale(benec)
                        ' An empty accfse means the XML gave no answer on a third-party accident,
                        ' so the user is asked; Cancel is the default button and leaves without
                        ' the CMU step below.
                        If facxml.ident.accfse = "" Then
                            tampmat = "Attention!"
                            mess = "Feuille de soins pour le patient " & VITALE.benef(ind).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(ind).Fields(VITALE_PRENOM)
                            mess = mess & vbLf & vbCr & "S'agit-il d'un accident de droit commun causé par un tiers ?"
                            dernign = vbQuestion + vbYesNoCancel + vbDefaultButton3
                            tertaire = MsgBox(mess, dernign, tampmat)
                            Select Case tertaire
                                Case Is = vbCancel
                                    Exit Sub
                                Case Is = vbYes
                                    facxml.ident.accfse = "O"
                                    facfse.ident.accfse = "O"
                                    Formsoin.Check1(0).CheckState = 1
                                    Formsoin.optfds.SelectedIndex = 0
                                Case Is = vbNo
                                    facxml.ident.accfse = "N"
                                    facfse.ident.accfse = "N"
                                    Formsoin.Check1(0).CheckState = 0
                                    Formsoin.optfds.SelectedIndex = 1
                            End Select
                        Else
                            ' Any accfse other than "O" is applied to facfse and the form as "N".
                            If facxml.ident.accfse = "O" Then
                                facfse.ident.accfse = "O"
                                Formsoin.Check1(0).CheckState = 1
                                Formsoin.optfds.SelectedIndex = 0
                            Else
                                facfse.ident.accfse = "N"
                                Formsoin.Check1(0).CheckState = 0
                                Formsoin.optfds.SelectedIndex = 1
                            End If
                        End If

                        'gestion automatique des demande des tp des caisses qui le permettent
                        If VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU _
                            Or VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = NO_CONTRAT_CMU_BIS Then
                            If Formsoin.tpamo.CheckState = 0 Then
                                Formsoin.tpamo.CheckState = 1
                            End If
                            If Formsoin.tpcomp.CheckState = 0 Then
                                Formsoin.tpcomp.CheckState = 1
                            End If
                        End If
                        For dernign = 1 To 100
                            Application.DoEvents()
                        Next
                        Exit Sub

                    End If
                Next
                ' Reached only when no beneficiary matched, so the user chooses one in
                ' choixbenvit.
                choixbenvit.ShowDialog()
            End If
        End If

    End Sub
    Public Sub inixml(ByRef txml As Object)
        Dim retourfic As Integer
        Dim fich As String
        fich = Space(255)
        retourfic = GetPrivateProfileString(sectionxml, sfichierxml, "c:\transCAM\trfse.xml", fich, 255, tcecini)
        fich = Trim(fich)
        ' The API writes the value and a terminating null into the space-filled buffer; Trim
        ' removes the spaces but not the null, so the last character is dropped. An empty value
        ' gives "", which gtimerxml then refuses.
        fichierxmlg = Left(fich, Len(fich) - 1)
        ' Clearing encoursxml and enabling txml lets the next gtimerxml call process the file; in
        ' this file only inixml clears the flag.
        encoursxml = False
        txml.Enabled = True
    End Sub
    Public Function gtimerxml() As Short
        ' Returns -1 without doing any work while a card read is running, while an XML pass is
        ' still flagged, or when the path is empty or names no existing file.
        If enlecturevit = True Then
            Return -1
        End If
        If encoursxml = True Then
            Return -1
        End If
        If fichierxmlg = "" Then
            Return -1
        End If
        If Dir(fichierxmlg) = "" Then
            Return -1
        End If
        ' The flag is set before gficxml runs so a re-entrant call returns -1 instead of handling
        ' the same file twice.
        encoursxml = True
        gficxml()
        Return 0
    End Function
    Public Function ok_lire_vitale_xml(ByRef ind As Object) As Boolean

        ' True only when every non-empty criterion in patientxml agrees with beneficiary ind; all
        ' checks run, blank criteria are skipped, and an empty patientxml accepts any beneficiary.
        ok_lire_vitale_xml = True
        If patientxml.nom <> "" Then
            ' UCase together with Option Compare Text makes the surname and first name tests
            ' ignore case.
            If UCase(patientxml.nom) <> UCase(VITALE.benef(ind).Fields(VITALE_NOM_PATRO)) Then
                ok_lire_vitale_xml = False
            End If
        End If
        If patientxml.prenom <> "" Then
            If UCase(patientxml.prenom) <> UCase(VITALE.benef(ind).Fields(VITALE_PRENOM)) Then
                ok_lire_vitale_xml = False
            End If
        End If
        If patientxml.datnais <> "" And IsDate(patientxml.datnais) Then
            ' A datnais that parses as a date is reformatted to yyyymmdd and compared with the
            ' first 8 characters of the card birth date; a datnais that is not a date is ignored.
            If VB6.Format(CDate(patientxml.datnais), "yyyymmdd") <> Left(VITALE.benef(ind).Fields(VITALE_DATE_NAISSANCE), 8) Then
                ok_lire_vitale_xml = False
            End If
        End If
        If patientxml.datnaisc <> "" Then
            ' datnaisc is compared with the whole card field as it stands, without reformatting.
            If patientxml.datnaisc <> VITALE.benef(ind).Fields(VITALE_DATE_NAISSANCE) Then
                ok_lire_vitale_xml = False
            End If
        End If
        If patientxml.rg <> "" Then
            ' The twin rank is formatted with "0" so that a numeric field compares as its plain
            ' digits.
            If patientxml.rg <> VB6.Format(VITALE.benef(ind).Fields(VITALE_RANG_GEMELLAIRE), "0") Then
                ok_lire_vitale_xml = False
            End If
        End If

        If patientxml.ssassure <> "" Then
            ' The registration number is checked against the insured block, not the beneficiary,
            ' which ties the patient to the card holder.
            If patientxml.ssassure <> VITALE.assure.Fields(VITALE_NUMERO_IMMAT) Then
                ok_lire_vitale_xml = False
            End If
        End If

    End Function
End Module
