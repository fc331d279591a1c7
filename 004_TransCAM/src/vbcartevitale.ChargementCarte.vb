' Loads the health-card data returned by the FISISV_ calls into the module-level VITALE structure
' and copies the chosen beneficiary into the current patient record. charger_carte_vitale walks
' the card block by block. Block 0 must be the insured holder. Beneficiary blocks are numbered
' from 1 through indbvit, and each following sub-block (105 to 111) is attached to the latest
' beneficiary. lire_carte_vitale_forcee builds a date window, asks the reader for rights on that
' date, and then refreshes either one beneficiary (benec) or the whole card. The procedures share
' module state: ret, the 64000-character buffer tbv, the guard flag enlecturevit and the last-read
' window datelecturesiperime1/2. With Option Compare Text, string comparisons here ignore case.
Option Compare Text

Imports System.Data.SqlClient
Imports DAO
Imports System.Data.OleDb
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module vbcartevitale
    ''' <summary>
    ''' Block positions 0 to 300 are requested in order. FISISV_RecupStruct returns the id of the
    ''' block at that position, or a negative value once there are no more blocks.
    ''' </summary>
    Sub charger_carte_vitale()
        VITALE.Initialize()
        Dim inbl As Integer, iblocaccident As Integer = 0
        Dim c As Object
        ' indbvit starts at 0, so the first beneficiary block is stored at index 1. A sub-block
        ' arriving before any beneficiary would land on slot 0.
        indbvit = 0
        initSTSfds()
        For i As Integer = 0 To 300
            If i = 0 Then
                ' The buffer is refilled with 64000 spaces before each fetch, and that same length
                ' is passed as the size argument.
                tbv = New String(" ", 64000)
                inbl = i
                ret = FISISV_RecupStruct(inbl, tbv, 64000)
                TrapError(ret)
                ' Position 0 must hold the insured block. Any other result shows a message and
                ' abandons the whole load.
                If ret = VITALE_NO_BLOC_ASSURE Then
                    VITALE.assure = SSVBuffer2Bloc(tbv)

                    ' The work-accident and family blocks are emptied on every load. Without this,
                    ' a card lacking blocks 102 or 103 would keep the previous card's values.
                    VITALE.accidenttravail.Type = 0
                    VITALE.accidenttravail.Fields = New String(0) {}
                    VITALE.accidenttravail.FieldsCount = 0
                    VITALE.amofamille.Type = 0
                    VITALE.amofamille.Fields = New String(0) {}
                    VITALE.amofamille.FieldsCount = 0

                    ' The conversion runs only when the insured block id constant equals 40 and
                    ' lecteurunquarante is False.
                    If VITALE_NO_BLOC_ASSURE = 40 And lecteurunquarante = False Then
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
                tbv = New String(" ", 64000)
                inbl = i
                ret = FISISV_RecupStruct(inbl, tbv, 64000)
                TrapError(ret)
                ' A negative block id is the normal end of the card and stops the loop.
                If ret < 0 Then
                    Exit For
                End If
                Select Case ret
                    Case VITALE_NO_BLOC_BENEFICIAIRE
                        ' The counter is incremented before storing, so beneficiaries occupy
                        ' indexes 1 through indbvit. Their sub-block counters are zeroed here so
                        ' that counting restarts for this beneficiary.
                        indbvit = indbvit + 1
                        VITALE.benef(indbvit) = SSVBuffer2Bloc(tbv)
                        controle_donnees_vitale(indbvit)
                        If VITALE.benef(indbvit).Fields(VITALE_NIR_CERTIFIE) <> "" Then
                        End If
                        VITALE.cbenef(indbvit).presencegroupe105 = False
                        VITALE.cbenef(indbvit).nbperdamo = 0
                        VITALE.cbenef(indbvit).nbpercc = 0
                        VITALE.cbenef(indbvit).nbmutuelle = 0
                        VITALE.cbenef(indbvit).nbpermutuelle = 0
                        VITALE.cbenef(indbvit).nbdonneescomp = 0
                        VITALE.cbenef(indbvit).nbrufcomp = 0
                        ' Block id 41 with a non-blank field 7 triggers conversionmutuelle131140
                        ' on this beneficiary.
                        If ret = 41 Then
                            If Trim(VITALE.benef(indbvit).Fields(7)) <> "" Then conversionmutuelle131140(indbvit)
                        End If
                    Case 102
                        VITALE.amofamille = SSVBuffer2Bloc(tbv)
                    Case 103 'pas de contrat 51
                        VITALE.accidenttravail = SSVBuffer2Bloc(tbv)
                        ret = VITALE.accidenttravail.Fields(0)
                    Case 105 'PER ALD
                        VITALE.cbenef(indbvit).presencegroupe105 = True
                        ' A block whose trimmed text is 11 characters long is treated as empty. In
                        ' that case the count is set to 0 rather than a new entry being appended.
                        If Len(Trim(tbv)) = 11 Then
                            'si le bloc est vide
                            VITALE.cbenef(indbvit).nbperdamo = 0
                        Else
                            VITALE.cbenef(indbvit).nbperdamo = VITALE.cbenef(indbvit).nbperdamo + 1
                            ' These arrays are used from index 1, and element 0 stays unused.
                            ' ReDim Preserve grows the array to the new count and keeps earlier
                            ' entries; for example, the third PER CC block sets nbpercc to 3 and
                            ' the upper bound to 3.
                            ReDim Preserve VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo)
                            VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo) = SSVBuffer2Bloc(tbv)
                        End If
                    Case 106 'PER CC
                        VITALE.cbenef(indbvit).nbpercc = VITALE.cbenef(indbvit).nbpercc + 1
                        ReDim Preserve VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc)
                        VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc) = SSVBuffer2Bloc(tbv)
                        For k As Short = 0 To 3
                            c = VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc).Fields(k)
                        Next k
                    Case 107 'mutuelles
                        VITALE.cbenef(indbvit).nbmutuelle = VITALE.cbenef(indbvit).nbmutuelle + 1
                        ReDim Preserve VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle)
                        VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle) = SSVBuffer2Bloc(tbv)
                        ' Short values in field 0 are left-padded with zeros to 8 characters, so
                        ' "1234" becomes "00001234". Values of 8 or more characters are left
                        ' unchanged.
                        If Len(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0)) < 8 Then
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0) = Right("0000000" & VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0), 8)
                        End If
                        ' The services field is blanked unless the service type is "7". When the
                        ' type is "7", the field is cut to its first 10 characters.
                        If VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_TYPSERVSTS) <> "7" Then
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = ""
                        ElseIf Len(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS)) > 10 Then
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = Left(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS), 10)
                        End If

                        For k As Short = 0 To 5
                            c = VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(k)
                        Next k
                    Case 108 ' PER comp mutuelles
                        If Len(Trim(tbv)) = 11 Then
                            'si le bloc est vide
                            VITALE.cbenef(indbvit).nbpermutuelle = 0
                        Else
                            VITALE.cbenef(indbvit).nbpermutuelle = VITALE.cbenef(indbvit).nbpermutuelle + 1
                            ReDim Preserve VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle)
                            VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle) = SSVBuffer2Bloc(tbv)
                            For k As Short = 0 To 1
                                c = VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle).Fields(k)
                            Next k
                        End If
                    Case 109 'donones complémentaires bénéficiaire
                        VITALE.cbenef(indbvit).nbdonneescomp = VITALE.cbenef(indbvit).nbdonneescomp + 1
                        ReDim Preserve VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp)
                        VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp) = SSVBuffer2Bloc(tbv)
                        For k As Short = 0 To 11
                            c = VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(k)
                        Next k
                        ' Routing, domain and host identifier are kept only as a complete set. If
                        ' any one of them is blank, all three are blanked.
                        If VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_ROUTAGE) = "" Or VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_DOMAINE) = "" Or VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_IDENTHOTE) = "" Then
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_ROUTAGE) = ""
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_DOMAINE) = ""
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_IDENTHOTE) = ""
                        End If
                    ' Block 110 is accepted and nothing is stored.
                    Case 110 'guichet unique avec embryon indéfini
                    Case 111 'doits à la RUF
                        VITALE.cbenef(indbvit).nbrufcomp = VITALE.cbenef(indbvit).nbrufcomp + 1
                        ' nbrufcomp counts every block 111, but rufcomp holds only the last one
                        ' read.
                        VITALE.cbenef(indbvit).rufcomp = SSVBuffer2Bloc(tbv)
                    ' An unknown block id aborts the load. Blocks already read stay in VITALE, and
                    ' the slot clearing and beneficiary selection below are skipped.
                    Case Else
                        MsgBox("Id de bloc inconnu ?")
                        Exit Sub
                End Select
            End If
        Next i
        ' After this increment, indbvit is one past the last beneficiary; with one beneficiary it
        ' becomes 2. Slots from there up to 19 are then emptied, so no data from an earlier card
        ' remains.
        indbvit = indbvit + 1
        For i As Short = indbvit To 19
            For j As Short = 0 To VITALE.benef(i).FieldsCount - 1
                VITALE.benef(i).Fields(j) = ""
            Next j
            For j As Short = 0 To 11
                VITALE.cbenef(i).nbrufcomp = 0
                VITALE.cbenef(i).nbpercc = 0
                VITALE.cbenef(i).nbdonneescomp = 0
                VITALE.cbenef(i).nbmutuelle = 0
            Next j
        Next i

        currentAdrBeneficiaire = 0

        ' indbvit = 2 means exactly one beneficiary, who is loaded at once as benec 1. With zero
        ' or several beneficiaries, the choixbenvit dialog is shown modally and its reference is
        ' then released.
        If indbvit = 2 Then
            vitpresente = True
            benec = 1
            charger_donnees_vitale(benec)
            chdonfds()
        Else
            choixbenvit.ShowDialog()
            choixbenvit = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Name and first name come from beneficiary ben, while nomass and prenomass always come from
    ''' beneficiary 1. The birth date field is read as AAAAMMJJ and rewritten as JJ/MM/AAAA.
    ''' </summary>
    Sub charger_donnees_vitale(ByVal ben As Short)
        '****GROUPE 02


        identvit = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        patient(indpat).nom = VITALE.benef(ben).Fields(VITALE_NOM_PATRO)
        patient(indpat).prenom = VITALE.benef(ben).Fields(VITALE_PRENOM)

        patient(indpat).nomass = VITALE.benef(1).Fields(VITALE_NOM_PATRO)
        patient(indpat).prenomass = VITALE.benef(1).Fields(VITALE_PRENOM)

        patient(indpat).adresse = VITALE.benef(ben).Fields(VITALE_ADRESSE)
        patient(indpat).datenais = Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 1, 4)
        patient(indpat).numeroimm = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        patient(indpat).qualite = VITALE.benef(ben).Fields(VITALE_QUALITE)
        patient(indpat).typident = VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION)
        ' The electronic claim validity box is checked only when situec is nonzero and both the
        ' professional card and the health card are flagged as present.
        If situec <> 0 And cpspresente And vitpresente Then
            Formsoin.fsevalid.CheckState = CheckState.Checked
            facfse.ident.fsevalid = "O"
        End If
    End Sub
    ''' <summary>
    ''' A numeric string of at least 8 characters in the form AAAAMMJJ is returned as JJ/MM/AAAA.
    ''' Non-numeric or shorter input is returned unchanged.
    ''' </summary>
    Function cvdatejjmmaaaa(ByVal dateentree As String) As String
        If IsNumeric(dateentree) And Len(dateentree) >= 8 Then
            Return Mid(dateentree, 7, 2) & "/" & Mid(dateentree, 5, 2) & "/" & Mid(dateentree, 1, 4)
        Else
            Return dateentree
        End If
    End Function
    ''' <summary>
    ''' Characters 3-4, 5-6 and 7-8 are joined, so "12345678" gives "345678". A 6-digit input passes
    ''' the check but yields only 4 characters ("123456" gives "3456"). Failing input returns
    ''' "000000".
    ''' </summary>
    Function cvdateaammjj(ByRef dateentree As String) As String
        If IsNumeric(dateentree) And Len(dateentree) >= 6 Then
            Return Mid(dateentree, 3, 2) & Mid(dateentree, 5, 2) & Mid(dateentree, 7, 2)
        Else
            Return "000000"
        End If
    End Function
    ''' <summary>
    ''' With VITALE_TYPE_LECTURE equal to 0, the result is False and no lookup is made. Otherwise
    ''' the trimmed serial number is left-padded with zeros to 20 characters and looked up in
    ''' oppositionvitale through a parameterised DAO query.
    ''' </summary>
    Function carte_en_opposition() As Boolean
        Dim n As String, serie As String
        carte_en_opposition = False
        If VITALE_TYPE_LECTURE = 0 Then
            'carte serie
            'il s'agit d'une carte technique
        Else
            serie = Right("00000000000000000000" & Trim(VITALE.assure.Fields(VITALE_NUMERO_SERIE)), 20)
            n = "PARAMETERS pnoserie Text ( 255 ); select * from oppositionvitale where noserie=[pnoserie]"
            Dim qdop As QueryDef = bdd.CreateQueryDef("", n)
            qdop.Parameters("pnoserie").Value = serie
            Dim rsop As Recordset = qdop.OpenRecordset(RecordsetTypeEnum.dbOpenDynaset)
            ' EOF and BOF both True means the recordset is empty, so the card is not listed. Any
            ' matching row makes the result True.
            If rsop.EOF = True And rsop.BOF = True Then
            Else
                carte_en_opposition = True
            End If
            rsop.Close()
            qdop.Close()
        End If
    End Function


    Public Sub lire_carte_vitale_forcee(ByRef contrtim As Timer, dateexec As Date, datderprest As Object, date2 As Object)

        Dim ret As Integer, dateh As String
        Dim dated1 As Date
        Dim dated2 As Date
        ' enlecturevit blocks re-entry while a read is in progress. It is set before the work and
        ' cleared on every exit path below.
        If enlecturevit Or enlecturecps Or pasdelecteur Then Exit Sub
        enlecturevit = True

        Cursor.Current = Cursors.WaitCursor
        ' The date window depends on typps and on whether the serial-act box is checked. For a
        ' typps other than R, A, B or H, both dates keep Date's default value.
        Select Case typps
            Case "R"
                If declare32.soinsdentaires Then
                    dated1 = date_de_reference_AMO
                    dated2 = date_de_reference_AMO
                Else
                    If Formsoin.actserie.CheckState <> CheckState.Unchecked Then
                        dated1 = datderprest
                        If IsDate(date2) Then
                            dated2 = CDate(date2)
                        Else
                            dated2 = dateexec
                        End If
                    Else
                        dated1 = dateexec
                        dated2 = dateexec
                    End If
                End If

            Case "A"
                If Formsoin.actserie.CheckState <> CheckState.Unchecked Then
                    dated1 = datderprest
                    dated2 = date2
                Else
                    dated1 = dateexec
                    dated2 = dateexec
                End If

            Case "B", "H"
                dated1 = dateexec
                dated2 = date2
        End Select

        ' If the window equals the one last read, the card is not read again. Failed reads reset
        ' both stored dates to FromOADate(0), which forces a real read on the next call.
        If dated1 = datelecturesiperime1 And dated2 = datelecturesiperime2 Then
            enlecturevit = False
            Exit Sub
        Else
            datelecturesiperime1 = dated1
            datelecturesiperime2 = dated2
        End If


' This label is the retry target. The reader call repeats for as long as
' controle_erreur_lecture_vitale returns 2. Only dated2, formatted yyyymmdd, is passed to the
' reader; dated1 serves only in the skip test above.
enle:
        enlecturevit = True
        ret = Fisisv32.FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, VB6.Format(dated2, "yyyymmdd"))

        ' The block-number constants are reloaded after each reader call, using the set that
        ' matches lecteurunquarante.
        If lecteurunquarante Then
            chargerconstcommedroitsvitaleunquarante()
        Else
            chargerconstcommedroitsvitale()
            chargerconstcompunquarante()
        End If
        datelecturevitale = dateexec
        TrapError(ret)

        Select Case controle_erreur_lecture_vitale(ret)
            ' Result 1 abandons the read: the status is cleared, the stored window is reset so the
            ' next call reads again, and enleve_vitale runs.
            Case 1
                enlecturevit = False
                oklirevitale = 0
                datelecturesiperime1 = Date.FromOADate(0)
                datelecturesiperime2 = Date.FromOADate(0)
                enleve_vitale()
                Cursor.Current = Cursors.Default
                Exit Sub

            Case 2
                GoTo enle

        End Select

        ' On success the timer switches to the long interval and block 0 is fetched again. With
        ' benec already chosen, only block position benec is refetched and copied into the patient
        ' record; otherwise the full load runs, which may open the selection dialog.
        If ret = 0 Then
            'lecture ok
            contrtim.Interval = timerlongvit
            tbv = New String(" ", 64000)
            vbcartecps.ret = FISISV_RecupStruct(0, tbv, 64000)
            TrapError(vbcartecps.ret)
            If vbcartecps.ret = VITALE_NO_BLOC_ASSURE Then
                VITALE.assure = SSVBuffer2Bloc(tbv)
                ' An insured block with 2 or fewer fields is reported rather than loaded.
                If VITALE.assure.FieldsCount > 2 Then
                    If benec > 0 Then
                        tbv = New String(" ", 64000)
                        vbcartecps.ret = FISISV_RecupStruct(benec, tbv, 64000)
                        TrapError(vbcartecps.ret)
                        If vbcartecps.ret <> VITALE_NO_BLOC_BENEFICIAIRE Then
                            MsgBox("Erreur de lecture carte vitale")
                        Else
                            VITALE.benef(benec) = SSVBuffer2Bloc(tbv)
                            controle_donnees_vitale(benec)
                        End If
                        charger_donnees_vitale(benec)
                        dateh = VITALE.benef(benec).Fields(VITALE_SITUATION)
                        oklirevitale = 0
                    Else
                        charger_carte_vitale()
                        oklirevitale = 0
                    End If
                Else
                    MsgBox("carte bizarre ")
                End If
            Else
                ' When block 0 is not the insured block, the short interval makes the timer try
                ' again sooner.
                contrtim.Interval = timercourtvit
            End If
        Else
            ' A nonzero reader result drops the card data, shortens the timer interval, sets
            ' oklirevitale to -1 and resets the window so the next call reads again.
            enleve_vitale()
            contrtim.Interval = timercourtvit
            oklirevitale = -1
            datelecturesiperime1 = Date.FromOADate(0)
            datelecturesiperime2 = Date.FromOADate(0)
        End If

        Cursor.Current = Cursors.Default
        enlecturevit = False
    End Sub
End Module
