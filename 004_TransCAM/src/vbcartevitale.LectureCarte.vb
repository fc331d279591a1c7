' Reads a patient's health card through the Fisisv32 reader services, turns reader return codes
' into prompts with a retry or abort decision, and pulls the regime and fund codes out of an XML
' reply. lire_carte_vitale calls FISISV_LireDroitsVitale and hands the code to
' controle_erreur_lecture_vitale. It loops while that returns 2, abandons on 1 and goes on on 0.
' It then fetches the insured block with FISISV_RecupStruct and either loads a new card fully or
' refreshes one beneficiary of the card already loaded. Module flags such as enlecturevit,
' pasdelecteur, cpspresente and lecteurperime are shared between both routines: they block
' re-entry and carry reader state from one call to the next.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Xml
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM.LecteurCPS4
Partial Module vbcartevitale

    ''' <summary>
    ''' Maps a reader return code to a decision: 0 means carry on with the current result, 1 means
    ''' give up this reading, and 2 means read again. On Cancel, card-reader and health-card
    ''' problems give 1, while professional-card problems give 0. The caller then sees a nonzero
    ''' code with decision 0 and takes its removal branch. Because Case clauses are tried in order,
    ''' 65313 and 99999 get their own messages before the generic "Is &gt; 65280" clause. For
    ''' example, 65300 falls to that clause, while 1024 falls to Case Else.
    ''' </summary>
    Public Function controle_erreur_lecture_vitale(ByRef code As Object) As Short
        Dim retabort As Integer
        Dim iret As Short
        Select Case code
            Case 0
                iret = 0
            Case 61441
                ' Problème de format du code PIN
                If Formsoin.signature140(2).Checked = False Then
                    cpspresente = 0
                    retabort = MsgBox("Carte CPS absente ou mal introduite" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez la lecture de la carte VITALE", vbOKCancel)
                    If retabort <> vbCancel Then
                        iret = 2
                    Else
                        iret = 0
                    End If
                End If
            Case 61445 ' Pin ou le numero de serie de la carte CPS incorrect
                ' Clearing cpspresente marks the professional card as no longer usable for every
                ' professional-card error below.
                cpspresente = 0
                retabort = MsgBox("Carte CPS absente ou mal introduite" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez la lecture de la carte VITALE", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 0
                End If
            Case 61442 ' Carte CPS bloqu(suite a 3 erreurs de code PIN CPS)
                cpspresente = 0
                retabort = MsgBox("Carte CPS bloquée" & vbLf & vbCr & "Votre carte est inutilisable tant qu'elle n'a pas été remise en état", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 0
                End If
            Case 61443
                ' Code porteur erron
                cpspresente = 0
                retabort = MsgBox("Code porteur carte CPS erroné" & vbLf & vbCr & "Entrez à nouveau ce code et recommencez la lecture de la carte VITALE", vbOKCancel)
                If retabort <> vbCancel Then
                    ' The PIN dialog is only shown when a reader is present. Either way, OK
                    ' returns 2 so the caller reads again.
                    If Not pasdelecteur Then
                        fcodepin.ShowDialog()
                        fcodepin = Nothing
                    End If
                    iret = 2
                Else
                    iret = 0
                End If
            Case 61444, 61447 ' Carte CPS non valide
                cpspresente = 0
                retabort = MsgBox("Carte CPS non valide" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez la lecture de la carte VITALE" & vbLf & vbCr & "Si le problème persiste, vérifiez la date du lecteur ou contactez votre assistance technique", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 0
                End If
            Case 61457
                ' Outside a manual reading, an absent card is not prompted and silently ends the
                ' reading with 1.
                If lecturemanuellevitale = True Then
                    retabort = MsgBox("Carte vitale absente" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez", vbOKCancel)
                    If retabort <> vbCancel Then
                        iret = 2
                    Else
                        iret = 1
                    End If
                Else
                    iret = 1
                End If
            Case 61461
                retabort = MsgBox("Carte vitale absente" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 1
                End If
            Case 61463
                ' Anomalie dans la date d'exonér TM de l'assur
                retabort = MsgBox("Anomalie dans la date d'exonération TM de l'assuré" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez" & vbLf & vbCr & "Si le problème persiste, la carte VITALE doit être hors d'usage", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 0
                End If
            Case 61464
                retabort = MsgBox("Anomalie dans la date d'exonération TM du bénéficiaire" & vbLf & vbCr & "Vérifier si elle est bien introduite et recommencez" & vbLf & vbCr & "Si le problème persiste, la carte VITALE doit être hors d'usage", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 0
                End If
            Case 61478
                ' Pas les mm cartes CPS/cartes VITALE
                retabort = MsgBox("Les cartes VITALE et CPS sont incompatibles" & vbLf & vbCr & "Une des cartes est carte de test et l'autre réelle", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 0
                End If
            Case 61489
                retabort = MsgBox("Le délai de saisie du code porteur a été dépassé" & vbLf & vbCr & "Maximum 2 minutes pour saisir ce code sur le clavier du lecteur", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 0
                End If
            Case 61460 'insérée à l’envers ou défaut de personnalisation
                retabort = MsgBox("Carte VITALE introduite à l'envers" & vbLf & vbCr & "OU défaut de personnalisation de la carte VITALE" & vbCrLf & "OU date de fin de validité de la carte atteinte" & vbLf & vbCr & vbCrLf & "Si elle n'a pas été introduite à l'envers, cette carte n'est pas utilisable." & vbLf & vbCr &
                "Vous pouvez aussi facturer en mode dégradé", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 1
                End If
            Case 61462
                ' Code regime carte vitale non g(affiche message et continue
                MsgBox("Code régime assurance maladie de la carte VITALE non géré" & vbLf & vbCr & "Cette carte est inutilisable tant que les services SESAM-VITALE n'ont pas intégré ce régime", MsgBoxStyle.OkOnly)
                ' No choice is offered here: an unsupported regime always ends the reading.
                iret = 1
            Case 61474
                ' Secu des lots
                If lecteurperime = True Then
                    retabort = MsgBox("Sécurisation d'une série de lots en cours" & vbLf & vbCr & "Attendez la fin de cette action et recommencez la lecture", vbOKCancel)
                    If retabort <> vbCancel Then
                        iret = 2
                    Else
                        iret = 1
                    End If
                Else
                    retabort = MsgBox("Votre lecteur ne contient pas la bonne version du logiciel Sesam-Vitale. Vous devez charger une version plus récente de ce logiciel." & vbCrLf & vbCrLf &
                                      "Voulez-vous continuer en mode 'Compatibilité avec ancien lecteur périmé' ?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "TransCAM")
                    If retabort <> vbCancel Then
                        iret = 2
                        lecteurperime = True
                    Else
                        iret = 1
                        ' Refusing sets pasdelecteur, which makes lire_carte_vitale leave at its
                        ' first test on every later call.
                        pasdelecteur = -1
                    End If

                End If
            Case 61488
                retabort = MsgBox("Erreur lecteur de cartes" & vbLf & vbCr & "Vérifier si la carte est bien introduite et recommencez", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 1
                End If
            Case 61680
                MsgBox("Cette carte contient à la fois des périodes de droits mutuelle et des périodes de droits AMC : il est impossible de l'utiliser.", MsgBoxStyle.OkOnly)
                iret = 1
            Case 61695
                retabort = MsgBox("Message lecteur de cartes incohérent" & vbLf & vbCr & "Eteignez le lecteur puis mettez-le sous tension, et attendez le message ATTENTE ORDRE", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 1
                End If
            Case 61697
                retabort = MsgBox("Le lecteur n'est pas installé correctement", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 1
                End If
            Case 63504
                'B2
                MsgBox("Bloc ne contenant aucun champ dans la zone de mémoire en entrée" & vbLf & vbCr)
                ' This code always asks for another reading, with no Cancel option.
                iret = 2
            Case 65280
                ' Secu des lots
                retabort = MsgBox("Le lecteur de carte est en mode sécurisation des lots" & vbLf & vbCr & "Attendez la fin de cette action et recommencez la lecture", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 1
                End If
            Case 65313
                MsgBox("Code de la carte CPS non identifié, relisez la carte CPS")
                iret = 1
            Case 99999
                MsgBox("Erreur interne aux services FISISV32")
                iret = 1
            ' Only codes above 65280 that were not matched by an earlier Case reach this clause.
            Case Is > 65280
                retabort = MsgBox("Erreur interne aux services SESAM-vitale", vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 1
                End If
            Case Else
                retabort = MsgBox("Erreur " & Str(code), vbOKCancel)
                If retabort <> vbCancel Then
                    iret = 2
                Else
                    iret = 1
                End If
                Exit Select
        End Select
        Return iret
    End Function

    ''' <summary>
    ''' Polls the card, retries as controle_erreur_lecture_vitale decides, then loads either the
    ''' whole card or the current beneficiary. oklirevitale is left at 0 after a load and at -1 when
    ''' the card is removed or in opposition. It is not reset on the early exits. contrtim is
    ''' shortened when no usable card data came back.
    ''' </summary>
    Public Sub lire_carte_vitale(ByRef contrtim As Timer)
        Dim datelec As Date
        Dim longret As Integer
        Dim iretabort As Integer
        Dim retabort As Integer
        Dim sret As String
        Dim longmess As Integer
        Dim date1 As Date
        Dim testint As Integer
        Dim zt As Object

        ' Leaves at once if a reading is already running, the professional card is being read, no
        ' reader is available, or no professional situation is selected. situcps(situec) is
        ' indexed further down.
        If enlecturevit = True Or enlecturecps <> 0 Or pasdelecteur <> 0 Or situec = 0 Then
            Exit Sub
        End If
        facfse.ident.fsesansvitale = False
        ' Both dates are reset to the OLE Automation base date, which serves as the "not set"
        ' value for this reading.
        datelecturesiperime1 = Date.FromOADate(0)
        datelecturesiperime2 = Date.FromOADate(0)
        ' Set before any early exit, so every exit path below must clear it again or later calls
        ' would be refused.
        enlecturevit = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If encoursagrement AndAlso IsDate(Formsoin.datefds.Text) Then
            datelec = CDate(Formsoin.datefds.Text)
        Else
            datelec = Now
        End If
        ' An unparseable date on the care form stops the reading and releases the re-entry flag.
        If IsDate(Formsoin.datefds.Text) = False Then
            MsgBox("Date de la feuille de soins non numérique")
            enlecturevit = False
            Exit Sub
        End If
        Dim nouvdateref As Date
        If IsDate(facfse.ident.datpres) = False Then
            nouvdateref = CDate(Formsoin.datefds.Text)
        Else
            nouvdateref = CDate(facfse.ident.datpres)
        End If

        Dim str1 As New VB6.FixedLengthString(255)

        ' Test mode: the test-file entries in the sesame ini are cleared first. A first reading is
        ' then done at date_de_reference_AMO, and if the card's serial number has a "fichier"
        ' entry in cartest.ini, that file name is recorded.
        If GetPrivateProfileint("options", "vitaleforceeentest", 0, donfds.tcecini) = 1 Then
            retabort = WritePrivateProfileString("testssv", "numerofichiervitale", "0", sesamini)
            retabort = WritePrivateProfileString("testssv", "nomfichiervitale1", "", sesamini)

            retabort = Fisisv32.FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, VB6.Format(date_de_reference_AMO, "yyyymmdd"))
            chargerconstcommedroitsvitaleunquarante()
            TrapError(retabort)

            ' The code goes through the Object variable zt to match the ByRef Object parameter,
            ' and any change is copied back to retabort.
            zt = retabort
            iretabort = controle_erreur_lecture_vitale(zt)
            retabort = zt
            If retabort = 0 And iretabort = 0 Then
                tbv = New String(" ", 64000)
                ret = Fisisv32.FISISV_RecupStruct(0, tbv, 64000)
                TrapError(ret)
                If ret = VITALE_NO_BLOC_ASSURE Then
                    VITALE.assure = InterfaceSSV.SSVBuffer2Bloc(tbv)
                    If VITALE.assure.FieldsCount > 2 Then
                        str1.Value = Space(255)
                        ' testint is the number of characters written, so Left drops the space
                        ' padding of the fixed 255-character buffer.
                        testint = GetPrivateProfileString(VITALE.assure.Fields(VITALE_NUMERO_SERIE), "fichier", "", str1.Value, 255, "cartest.ini")
                        If Left(str1.Value, testint) <> "" Then
                            retabort = WritePrivateProfileString("testssv", "numerofichiervitale", "1", sesamini)
                            retabort = WritePrivateProfileString("testssv", "nomfichiervitale1", Left(str1.Value, testint), sesamini)
                        End If
                    End If
                End If
            End If
        End If
        ' Each pass works out the reading date again and reads rights at that date. The loop only
        ' ends through the decision of controle_erreur_lecture_vitale.
        Do
            enlecturevit = True
            sret = ""
            date1 = determinedatelecturevitale(typps, situcps(situec).Fields(13), date_de_reference_AMO, facfse.ident.datpres, saisiefse(0).datesaisie, sret)
            retabort = Fisisv32.FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, VB6.Format(date1, "yyyymmdd"))

            ' Return code 1024 gets one immediate second attempt after pending window messages are
            ' processed. A second 1024 goes on to the error handling like any other code.
            If retabort = 1024 Then
                Application.DoEvents()
                Log("Erreur 1024 sur Lire_carte_VITALE")
                retabort = Fisisv32.FISISV_LireDroitsVitale(G_resCPS, G_resVitale, codepin, VB6.Format(date1, "yyyymmdd"))
            End If
            ' The constant set used to decode the blocks depends on the reader type, and it must
            ' be loaded before the blocks are fetched below.
            If lecteurunquarante Then
                chargerconstcommedroitsvitaleunquarante()
            Else
                chargerconstcommedroitsvitale()
                chargerconstcompunquarante()
            End If
            datelecturevitale = date1
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            TrapError(retabort)
            zt = retabort
            iretabort = controle_erreur_lecture_vitale(zt)
            retabort = zt
            ' 2 starts another pass, 1 removes the card and leaves, and 0 exits the loop with
            ' retabort still holding the reader's code.
            Select Case iretabort
                Case 1
                    enlecturevit = False
                    oklirevitale = 0
                    enleve_vitale()
                    Exit Sub
                Case 2
                Case Else
                    Exit Do
            End Select
        Loop
        ' 61441 counts as success here because the error routine only returns 0 for it without a
        ' prompt. Any other nonzero code reaching this point was cancelled, so it goes to removal.
        If retabort = 0 Or retabort = 61441 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' A 64000-character buffer is filled by FISISV_RecupStruct, whose return value names
            ' the block type it wrote.
            tbv = New String(" ", 64000)
            ret = Fisisv32.FISISV_RecupStruct(0, tbv, 64000)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            TrapError(ret)
            If ret = VITALE_NO_BLOC_ASSURE Then
                VITALE.assure = InterfaceSSV.SSVBuffer2Bloc(tbv)
                ' A block with two fields or fewer is treated as unusable.
                If VITALE.assure.FieldsCount > 2 Then
                    If carte_en_opposition() = True Then
                        enlecturevit = False
                        oklirevitale = -1
                        enleve_vitale()
                        fMainForm.timervitale.Enabled = False
                        ' 48 + 1 is an exclamation icon with OK and Cancel buttons. The answer is
                        ' not used, because the state has already been cleared above.
                        longret = MsgBox("   ATTENTION   " & vbLf & vbCr & "Cette carte VITALE est déclarée en OPPOSITION !" & vbLf & vbCr & "Elle ne peut être utilisée !", 48 + 1, "Lire carte VITALE")
                        Exit Sub
                    End If
                    ' Si ce n'est pas le mm assure
                    If VITALE.assure.Fields(VITALE_NUMERO_IMMAT) <> identvit Or vitpresente = False Then
                        forclost = CShort(-1)
                        charger_carte_vitale()
                        oklirevitale = 0
                    Else
                        ' Block 0 is the insured person, so beneficiaries are looked for from
                        ' index 1. The loop counts beneficiary blocks until it reaches the
                        ' benec-th one or the service returns a negative code. For example, with
                        ' benec = 2 and blocks 1 beneficiary, 2 other, 3 beneficiary, it stops at
                        ' j = 3 with that block in tbv.
                        If benec > 0 Then
                            Dim i As Short = 0
                            Dim j As Short = 0
                            Do
                                j = j + 1
                                tbv = New String(" ", 64000)
                                ret = Fisisv32.FISISV_RecupStruct(j, tbv, 64000)
                                TrapError(ret)
                                If ret = VITALE_NO_BLOC_BENEFICIAIRE Then
                                    i = i + 1
                                End If
                            Loop Until ret < 0 Or i = benec
                            ' If the scan ended without reaching the wanted beneficiary, an error
                            ' is shown and the stored block is left as it was. The data is still
                            ' loaded just after.
                            If ret <> VITALE_NO_BLOC_BENEFICIAIRE Then
                                MsgBox("Erreur de lecture carte vitale")
                            Else
                                VITALE.benef(benec) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                                controle_donnees_vitale(benec)
                            End If
                            charger_donnees_vitale(benec)
                            oklirevitale = 0
                        Else
                            ' benec of 0 means the insured person is the one in use, so the whole
                            ' card is loaded again.
                            forclost = CShort(-1)
                            charger_carte_vitale()
                            oklirevitale = 0
                        End If
                    End If
                Else
                    MsgBox("carte bizarre ")
                End If
            Else
                ' No insured block came back, so the timer's next tick comes after the shorter
                ' interval timercourtvit.
                contrtim.Interval = timercourtvit
            End If
        Else
            enleve_vitale()
            contrtim.Interval = timercourtvit
            oklirevitale = -1
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' The only normal exit; it releases the re-entry flag set at the start of the reading.
        enlecturevit = False
    End Sub
    ''' <summary>
    ''' Walks BeneficiaireDeSoins, then Assure, then OrganismeAMO, and takes the regime and
    ''' managing-fund codes from the children of that last node. Under Option Compare Text the upper
    ''' three name tests ignore case, and the last level is upper-cased. If a path appears more than
    ''' once, the last value found wins, and both outputs stay empty when nothing matches.
    ''' </summary>
    Public Sub recuperer_regime_caisse_adr(ByRef reponseNode As XmlNode, ByRef regime As String, ByRef caisse As String)
        regime = ""
        caisse = ""
        Dim contexteNode As XmlNode
        Dim feuilledesoinsNode As XmlNode
        Dim beneficiaireNode As XmlNode
        Dim amoNode As XmlNode
        Dim noeudNode As XmlNode
        Dim nom_neoud As String

        For Each contexteNode In reponseNode.ChildNodes
            If contexteNode.LocalName = "BeneficiaireDeSoins" Then
                For Each feuilledesoinsNode In contexteNode.ChildNodes
                    If feuilledesoinsNode.LocalName = "Assure" Then
                        For Each noeudNode In feuilledesoinsNode.ChildNodes
                            If noeudNode.LocalName = "OrganismeAMO" Then
                                For Each amoNode In noeudNode.ChildNodes
                                    nom_neoud = amoNode.LocalName.ToUpper
                                    Select Case nom_neoud
                                        Case "CODEREGIME"
                                            regime = amoNode.InnerText
                                        Case "CODECAISSEGESTIONNAIRE"
                                            caisse = amoNode.InnerText
                                    End Select
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub
End Module
