' Reads a health-insurance card's data structures through the FISISV_ calls into the shared VITALE
' record and copies one beneficiary into the current patient entry. lire_carte_vitale_forcee is
' the entry point: it works out a date range from typps, asks the reader for rights at the end
' date and retries while the error check asks for it. It then either refetches only the selected
' beneficiary (benec) or calls charger_carte_vitale for a full load. The full load walks
' structures in index order, so each per-beneficiary block is attached to the beneficiary block
' read just before it. Module-level state such as enlecturevit, oklirevitale, indbvit and benec is
' shared by these routines and their caller.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module vbcartevitale

    ''' <summary>
    ''' Full load, called from lire_carte_vitale_forcee after FISISV_LireDroitsVitale returned 0.
    ''' Each structure is copied into a 64000-character buffer and turned into a block with
    ''' SSVBuffer2Bloc.
    ''' </summary>
    Public Sub charger_carte_vitale()
        VITALE.Initialize()
        ' The counter is incremented before each beneficiary is stored, so beneficiaries occupy
        ' slots 1..n of VITALE.benef and slot 0 is not filled by this loop.
        indbvit = 0
        initSTSfds()

        ' Up to 301 structure indexes are tried; the loop stops early as soon as the library
        ' returns a negative value.
        For i As Integer = 0 To 300

            If i = 0 Then
                tbv = New String(" ", 64000)
                ret = FISISV_RecupStruct(i, tbv, 64000)
                TrapError(ret)
                ' Index 0 must be the insured block. Any other return aborts the whole load with a
                ' message, leaving VITALE as Initialize left it.
                If ret = VITALE_NO_BLOC_ASSURE Then
                    VITALE.assure = SSVBuffer2Bloc(tbv)
                    VITALE.accidenttravail.Type = 0
                    ' Blocks 102 and 103 are optional; these defaults (type 0, one slot, count 0)
                    ' remain when the card has neither.
                    VITALE.accidenttravail.Fields = New String(0) {}
                    VITALE.accidenttravail.FieldsCount = 0

                    VITALE.amofamille.Type = 0
                    VITALE.amofamille.Fields = New String(0) {}
                    VITALE.amofamille.FieldsCount = 0

                    ' The conversion runs only when the insured block id constant is 40 and the
                    ' reader is not of the lecteurunquarante kind.
                    If VITALE_NO_BLOC_ASSURE = 40 And Not lecteurunquarante Then conversion40_101()
                Else
                    MsgBox("Pas de 4 ??  " & Str(VITALE_NO_BLOC_ASSURE))
                    Exit Sub
                End If

            Else
                tbv = New String(" ", 64000)
                ret = FISISV_RecupStruct(i, tbv, 64000)
                TrapError(ret)
            End If
            ' For index 0 this test is never reached with a negative value, because a non-insured
            ' return has already left the routine.
            If ret < 0 Then Exit For
            If i <> 0 Then
                Select Case ret
                    ' Blocks 105 to 111 below are stored under the current indbvit, so they attach
                    ' to the most recent beneficiary block.
                    Case VITALE_NO_BLOC_BENEFICIAIRE
                        indbvit = indbvit + 1
                        VITALE.benef(indbvit) = SSVBuffer2Bloc(tbv)
                        ' A failed data check abandons the whole load: the date pair is zeroed so
                        ' the next forced read goes to the card again, and the card is removed.
                        ' The message result in rep does not resume loading.
                        If controle_donnees_vitale(indbvit) = False Then
                            enlecturevit = False
                            oklirevitale = -1
                            datelecturesiperime1 = Date.FromOADate(0)
                            datelecturesiperime2 = Date.FromOADate(0)
                            enleve_vitale()
                            rep = MsgBox("   ATTENTION ! " & vbLf & vbCr & "Cette carte VITALE comporte des données incorrectes, vous ne pouvez pas facturer avec !" & vbLf & vbCr & "Veuillez mettre à jour la carte !",
                                         vbExclamation Or vbOKCancel, "Lire carte VITALE")
                            Exit Sub
                        End If
                        ' These counters are reset here because the group cases below only
                        ' increment them.
                        VITALE.cbenef(indbvit).presencegroupe105 = False
                        VITALE.cbenef(indbvit).nbperdamo = 0
                        VITALE.cbenef(indbvit).nbpercc = 0
                        VITALE.cbenef(indbvit).nbmutuelle = 0
                        VITALE.cbenef(indbvit).nbpermutuelle = 0
                        VITALE.cbenef(indbvit).nbdonneescomp = 0
                        VITALE.cbenef(indbvit).nbrufcomp = 0
                        ' The mutual conversion runs only when the beneficiary block id is 41 and
                        ' field 7 is not blank.
                        If ret = 41 AndAlso Trim(VITALE.benef(indbvit).Fields(7)) <> "" Then
                            conversionmutuelle131140(indbvit)
                        End If

                    Case 102
                        VITALE.amofamille = SSVBuffer2Bloc(tbv)

                    Case 103
                        VITALE.accidenttravail = SSVBuffer2Bloc(tbv)
                        ret = VITALE.accidenttravail.Fields(0)

                    Case 105
                        VITALE.cbenef(indbvit).presencegroupe105 = True
                        ' A buffer whose trimmed text is exactly 11 characters is treated as an
                        ' empty group: the count goes back to 0 and nothing is appended, though
                        ' the presence flag stays True.
                        If VB.Len(Trim(tbv)) = 11 Then
                            VITALE.cbenef(indbvit).nbperdamo = 0
                        Else
                            VITALE.cbenef(indbvit).nbperdamo = VITALE.cbenef(indbvit).nbperdamo + 1
                            ' Each group array is resized to its new count and the count is used
                            ' as the index, so these arrays are 1-based and element 0 stays
                            ' unused.
                            ReDim Preserve VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo)
                            VITALE.cbenef(indbvit).perdamo(VITALE.cbenef(indbvit).nbperdamo) = SSVBuffer2Bloc(tbv)
                        End If

                    Case 106
                        VITALE.cbenef(indbvit).nbpercc = VITALE.cbenef(indbvit).nbpercc + 1
                        ReDim Preserve VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc)
                        VITALE.cbenef(indbvit).percc(VITALE.cbenef(indbvit).nbpercc) = SSVBuffer2Bloc(tbv)

                    Case 107
                        VITALE.cbenef(indbvit).nbmutuelle = VITALE.cbenef(indbvit).nbmutuelle + 1
                        ReDim Preserve VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle)
                        VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle) = SSVBuffer2Bloc(tbv)
                        ' Codes shorter than 8 are left-padded with zeros, for example "1234"
                        ' becomes Right("0000000" & "1234", 8) = "00001234".
                        If Len(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0)) < 8 Then VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0) = Right(New String("0", 7) & VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(0), 8)

                        ' The services text is kept only when the service type is "7", and it is
                        ' then cut to its first 10 characters. For every other type it is emptied.
                        If VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_TYPSERVSTS) <> "7" Then
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = ""
                        ElseIf (Len(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS)) > 10) Then
                            VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = Left(VITALE.cbenef(indbvit).mutuelle(VITALE.cbenef(indbvit).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS), 10)
                        End If

                    Case 108

                        ' Same empty-group rule as block 105, but without a presence flag.
                        If VB.Len(Trim(tbv)) = 11 Then
                            VITALE.cbenef(indbvit).nbpermutuelle = 0
                        Else
                            VITALE.cbenef(indbvit).nbpermutuelle = VITALE.cbenef(indbvit).nbpermutuelle + 1
                            ReDim Preserve VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle)
                            VITALE.cbenef(indbvit).perdmut(VITALE.cbenef(indbvit).nbpermutuelle) = SSVBuffer2Bloc(tbv)
                        End If

                    Case 109
                        VITALE.cbenef(indbvit).nbdonneescomp = VITALE.cbenef(indbvit).nbdonneescomp + 1
                        ReDim Preserve VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp)
                        VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp) = SSVBuffer2Bloc(tbv)

                        ' The three routing fields are kept all-or-nothing: if any of them is
                        ' empty, all three are cleared.
                        If (VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_ROUTAGE) = "" Or
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_DOMAINE) = "" Or
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_IDENTHOTE) = "") Then
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_ROUTAGE) = ""
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_DOMAINE) = ""
                            VITALE.cbenef(indbvit).donneescomp(VITALE.cbenef(indbvit).nbdonneescomp).Fields(VITALE_COMPL_IDENTHOTE) = ""
                        End If

                    ' Block 110 is accepted and its content dropped.
                    Case 110

                    Case 111
                        ' The count grows with each block, but only the last rufcomp block is
                        ' kept.
                        VITALE.cbenef(indbvit).nbrufcomp = VITALE.cbenef(indbvit).nbrufcomp + 1
                        VITALE.cbenef(indbvit).rufcomp = SSVBuffer2Bloc(tbv)

                    Case Else
                        ' An unknown id aborts without clearing the trailing slots and without
                        ' calling either interface routine below.
                        MsgBox("Id de bloc inconnu ?")
                        Exit Sub
                End Select
            End If
        Next i
        ' indbvit now points to the first unused slot; with two beneficiaries read it becomes 3.
        indbvit = indbvit + 1

        ' Slots from the first unused one up to 19 get empty fields and zero counters. The inner
        ' loop only repeats the same four assignments.
        For i As Short = indbvit To 19
            For j As Short = 0 To (VITALE.benef(i).FieldsCount - 1)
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
        ' A value of 2 means exactly one beneficiary was read. That beneficiary is selected and
        ' loaded at once; with none or several, afficheRelectureVitale is called instead.
        If indbvit = 2 Then
            vitale_presente = True
            benec = 1
            charger_donnees_vitale(benec)
            interface_librairie.chdonfds()
        Else
            interface_librairie.afficheRelectureVitale()
        End If

    End Sub

    ''' <summary>
    ''' Copies beneficiary ben and the insured block into patient(indpat). indpat must already point
    ''' to the entry to fill.
    ''' </summary>
    Public Sub charger_donnees_vitale(ben As Short)

        identvit = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        patient(indpat).nom = VITALE.benef(ben).Fields(VITALE_NOM_PATRO)
        patient(indpat).prenom = VITALE.benef(ben).Fields(VITALE_PRENOM)
        ' The insured-person names always come from beneficiary 1, whatever ben is.
        patient(indpat).nomass = VITALE.benef(1).Fields(VITALE_NOM_PATRO)
        patient(indpat).prenomass = VITALE.benef(1).Fields(VITALE_PRENOM)
        patient(indpat).adresse = VITALE.benef(ben).Fields(VITALE_ADRESSE)
        ' An yyyymmdd field becomes dd/mm/yyyy, for example "12345678" gives "78/56/1234".
        patient(indpat).datenais = Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(ben).Fields(VITALE_DATE_NAISSANCE), 1, 4)
        patient(indpat).numeroimm = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        patient(indpat).qualite = VITALE.benef(ben).Fields(VITALE_QUALITE)
        patient(indpat).typident = VITALE.assure.Fields(VITALE_TYPE_IDENTIFICATION)

        ' The FSE is marked valid only when situec is non-zero and both cards are present.
        ' Otherwise the current validity is left as it is.
        If CBool(situec) And cpspresente And vitale_presente Then
            Call interface_librairie.setValiditeFse(True)
            facfse.ident.fsevalid = "O"
        End If
    End Sub

    ''' <summary>
    ''' Keeps characters 3 to 8 of a numeric string, so "12345678" gives "345678". A six-character
    ''' input yields only four characters, and non-numeric or shorter input gives "000000".
    ''' </summary>
    Public Function cvdateaammjj(ByRef dateentree As String) As String
        If IsNumeric(dateentree) And Len(dateentree) >= 6 Then
            cvdateaammjj = Mid(dateentree, 3, 2) & Mid(dateentree, 5, 2) & Mid(dateentree, 7, 2)
        Else
            cvdateaammjj = "000000"
        End If
    End Function

    Public Function carte_en_opposition() As Boolean
        Dim requete As String
        Dim rstopp As DAO.Recordset
        Dim qdopp As DAO.QueryDef
        Dim norse As String
        carte_en_opposition = False
        ' The opposition table is consulted only when VITALE_TYPE_LECTURE is non-zero; otherwise
        ' the result stays False.
        If VITALE_TYPE_LECTURE <> 0 Then
            ' The serial number is trimmed and left-padded with zeros to 20 characters, for
            ' example "ABC123" becomes 14 zeros followed by "ABC123".
            norse = Right(New String("0", 20) & Trim(VITALE.assure.Fields(VITALE_NUMERO_SERIE)), 20)
            requete = "PARAMETERS pnoserie Text; select * from oppositionvitale where noserie=[pnoserie]"
            qdopp = bdd.CreateQueryDef("", requete)
            ' The serial is bound as a query parameter rather than concatenated into the SQL text.
            qdopp.Parameters("pnoserie").Value = norse
            rstopp = qdopp.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' Any matching row, meaning a recordset that is not both EOF and BOF, marks the card
            ' as opposed.
            If Not (rstopp.EOF And rstopp.BOF) Then
                carte_en_opposition = True
            End If
            rstopp.Close()
            qdopp.Close()
        End If
    End Function

    Public Sub lire_carte_vitale_forcee(ByRef contrtim As System.Windows.Forms.Timer, dateexec As Date, datderprest As Object, date2 As Object)
        Dim datedeb, datefin As Date
        Dim retvit As Integer
        Dim verif As Integer
        ' VB Booleans are -1 when True, so the Or is 0 only when no card read is running and a
        ' reader exists. enlecturevit also blocks re-entry while this read runs.
        If (enlecturevit Or enlecturecps Or pasdelecteur) = 0 Then

            enlecturevit = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Prescription type picks the rights period. Any other typps value leaves both dates
            ' at the Date default.
            Select Case typps
                Case "R"
                    If soinsdentaires Then 'cas particulier des soins dentaires
                        datedeb = date_de_reference_AMO
                        datefin = date_de_reference_AMO
                    ElseIf facfse.ident.actes_en_serie Then
                        datedeb = CDate(datderprest)
                        If IsDate(date2) Then
                            datefin = CDate(date2)
                        Else
                            datefin = dateexec
                        End If
                    Else
                        datedeb = dateexec
                        datefin = dateexec
                    End If
                Case "A"
                    If facfse.ident.actes_en_serie Then
                        datedeb = CDate(datderprest)
                        datefin = CDate(date2)
                    Else
                        datedeb = dateexec
                        datefin = dateexec
                    End If
                Case "B", "H"
                    datedeb = dateexec
                    datefin = CDate(date2)
            End Select
            ' Skip the card read when the date range matches the last successful read. Both bounds
            ' are reset to zero after a failed read, so the next call always reads the card
            ' again.
            If datedeb = datelecturesiperime1 And datefin = datelecturesiperime2 Then
                enlecturevit = False
                Exit Sub
            End If
            datelecturesiperime1 = datedeb
            datelecturesiperime2 = datefin
            Do 'do while redemande code pin 
                enlecturevit = True
                ' Rights are asked for at the end of the period, formatted yyyymmdd.
                retvit = FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, VB6.Format(datefin, "yyyymmdd"))
                If lecteurunquarante Then
                    chargerconstcommedroitsvitaleunquarante()
                Else
                    chargerconstcommedroitsvitale()
                    chargerconstcompunquarante()
                End If
                datelecturevitale = dateexec
                TrapError(retvit)
                ' A result of 2 repeats the read, 1 is a blocking failure, and any other value
                ' lets the code continue.
                verif = controle_erreur_lecture_vitale(retvit, facfse.ident.mode_desynchro)
            Loop While verif = 2 'carte non insérée insérée dans autre lecteur etc
            If verif = 1 Then 'erreur bloquante de lecture, impossible de lire les droits
                enlecturevit = False
                oklirevitale = 0
                datelecturesiperime1 = Date.FromOADate(0)
                datelecturesiperime2 = Date.FromOADate(0)
                enleve_vitale()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

            ' On success the caller's timer switches to the long interval, and only the insured
            ' block is fetched first.
            If retvit = 0 Then
                contrtim.Interval = timerlongvit
                tbv = New String(" ", 64000)
                ret = FISISV_RecupStruct(0, tbv, 64000)
                TrapError(ret)
                If ret = VITALE_NO_BLOC_ASSURE Then
                    VITALE.assure = SSVBuffer2Bloc(tbv)
                    ' An insured block with two fields or fewer is rejected with a message.
                    If VITALE.assure.FieldsCount > 2 Then
                        ' When a beneficiary is already selected, only the structure at index
                        ' benec is refetched, and it must be a beneficiary block that passes the
                        ' data check.
                        If benec > 0 Then
                            tbv = New String(" ", 64000)
                            ret = FISISV_RecupStruct(benec, tbv, 64000)
                            TrapError(ret)
                            If ret <> VITALE_NO_BLOC_BENEFICIAIRE Then
                                MsgBox("Erreur de lecture carte vitale")
                                oklirevitale = -1
                                datelecturesiperime1 = Date.FromOADate(0)
                                datelecturesiperime2 = Date.FromOADate(0)
                            Else
                                VITALE.benef(benec) = SSVBuffer2Bloc(tbv)
                                If controle_donnees_vitale(benec) Then
                                    charger_donnees_vitale(benec)
                                    oklirevitale = 0
                                Else
                                    oklirevitale = -1
                                    datelecturesiperime1 = Date.FromOADate(0)
                                    datelecturesiperime2 = Date.FromOADate(0)
                                End If
                            End If
                        Else
                            ' With no beneficiary selected, the full load runs and may select one
                            ' itself.
                            charger_carte_vitale()
                            oklirevitale = 0
                        End If
                    Else
                        MsgBox("carte bizarre ")
                    End If
                Else
                    ' The timer is put back to the short interval when structure 0 is not the
                    ' insured block.
                    contrtim.Interval = timercourtvit
                End If
            Else
                ' A non-zero reader result that the error check did not treat as blocking still
                ' removes the card and zeroes the date pair.
                enleve_vitale()
                contrtim.Interval = timercourtvit
                oklirevitale = -1
                datelecturesiperime1 = Date.FromOADate(0)
                datelecturesiperime2 = Date.FromOADate(0)


            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            enlecturevit = False
        End If
    End Sub


End Module
