' Checks a care sheet and asks the user to confirm it before mise_en_forme_fse builds it. The
' order of steps is fixed: the current act line, the TLA setup, the patient choice, the field
' checks, a re-read of the VITALE card with a comparison of rights, a recalculation of amounts,
' user confirmation, and then a check that the amounts did not change. Every refusal returns -1.
' Many refusals also set oldnum to 99999999 and oldnompre to empty, so the next attempt is not
' taken as the same patient. Option Compare Text makes every string comparison here ignore case,
' including the patient-name checks.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module ssvfse

    ''' <summary>
    ''' Returns -1 as soon as a check fails or the user cancels; otherwise it returns the result of
    ''' mise_en_forme_fse. The cursor is reset to Default before each blocking message box.
    ''' </summary>
    Public Function meffsee() As Short
        Dim laste As String, lasercode As String
        Dim lasta As Short, lail As Integer
        Dim lchoixfseen As String

        Dim kquel As Integer, txachoix As String, loptscmd As Boolean

        Dim retoursttsdate As Short
        Dim ope As TLAmod.eConfigTLA
        Dim libmutuelleencours As String
        Dim montantmodifie_tx As String, montantmodifie_ts As String

        Dim recalculcomplementaire As Integer

        Dim typeconv As String

        Dim todrefvitale As Boolean
        Dim datedetermineevitale As Date
        Dim datelecturecalculee As Date

        Dim mtotremb As Double
        Dim mduremb As Double

        Dim lsup As Integer

        ' These totals are saved before the recalculation further down, so the check after
        ' confirmation can tell whether calculbasetauxremb and calcultotfds changed the amount due
        ' or the total.
        mtotremb = Strfse.facfse.ident.mttotal
        mduremb = Strfse.facfse.ident.mtdu
        ' forclost stays -1 while the act line and the TLA setup are checked, and is set to 0 only
        ' once they pass. An exit between the two assignments leaves it at -1.
        forclost = -1

        ' Checks the act line being edited (pfds.oligec). Its grid row is the line index minus
        ' pfds.premlig. Any non-zero result blocks the save.
        lsup = SP_LostFocus(Formsoin.tableaucp(pfds.oligec - pfds.premlig), Strfse.saisiefse(pfds.oligec).prestasaisie, DecSP1, NDecSP1, pfds.oligec)
        If lsup <> 0 Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox("Pas d'enregistrement possible : saisie actes incorrecte")
            meffsee = -1
            Exit Function
        End If

        ' In TLA mode, no TLA configured always refuses. Version 1.3 only refuses when DRE or
        ' dressfse is ticked. A mix of 1.3 and 1.4 only shows a warning and carries on.
        If Formsoin.mdfse(4).Checked = True Then
            ope = TLAmod.TLA_Config()
            If ope = TLAmod.eConfigTLA.eConfigTLA_NADA Then
                meffsee = -1
                Cursor.Current = System.Windows.Forms.Cursors.Default
                lail = CInt(MsgBox("Aucun TLA n'est configuré sur ce poste, " & vbCrLf & "il n'est pas possible de signer une facture en mode TLA.", MsgBoxStyle.Exclamation, "TransCAM"))
                Exit Function
            End If
            If ope = TLAmod.eConfigTLA.eConfigTLA_130 Then
                If (Formsoin.DRE.CheckState <> System.Windows.Forms.CheckState.Unchecked) Or (Formsoin.dressfse.CheckState <> System.Windows.Forms.CheckState.Unchecked) Then
                    meffsee = -1
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    lail = CInt(MsgBox("Tous les TLA configuré sur ce poste sont en version 1.3." & vbCrLf & vbCrLf & "Les TLA 1.3x n'acceptant pas les DRE," & vbCrLf & "il n'est pas possible de signer une DRE en mode TLA.", MsgBoxStyle.Exclamation, "TransCAM"))
                    Exit Function
                End If
            End If
            If ope = TLAmod.eConfigTLA.eConfigTLA_130_140 Then
                If (Formsoin.DRE.CheckState <> System.Windows.Forms.CheckState.Unchecked) Or (Formsoin.dressfse.CheckState <> System.Windows.Forms.CheckState.Unchecked) Then
                    lail = CInt(MsgBox("Un ou plusieurs TLA 1.3x sont configurés sur ce poste." & vbCrLf & vbCrLf & "Les TLA 1.3x n'acceptant pas les DRE," & vbCrLf & "cette facture ne pourra pas être chargée que dans un TLA 1.4.", MsgBoxStyle.Exclamation, "TransCAM"))
                End If
            End If
        End If

        forclost = 0

        ' benec = 0 means no beneficiary is selected yet.
        If benec = 0 Then
            meffsee = -1
            Cursor.Current = System.Windows.Forms.Cursors.Default
            lail = CInt(MsgBox("Il faut au moins choisir un patient" & vbLf & vbCr & "Ou bien lire une carte VITALE"))
            Exit Function
        End If

        ' Same insured number and same "surname firstname" as the last saved sheet. Only an
        ' explicit Yes goes on; No returns -1 and keeps oldnum and oldnompre.
        If oldnum = VITALE.assure.Fields(VITALE_NUMERO_IMMAT) And oldnompre = VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            lail = CInt(MsgBox("Nouvelle feuille de soins pour le même patient ?", MsgBoxStyle.YesNo))
            If lail = MsgBoxResult.Yes Then
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Else
                meffsee = -1
                Exit Function
            End If
        End If

        ' These flags are set before controlechampsfse runs. A negative result from it stops the
        ' save.
        controleprov = True
        controledef = False
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        lasta = controlechampsfse()
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If lasta < 0 Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            meffsee = -1
            Exit Function
        End If

        ' The supplementary rights code and contract are read before the card re-read, so the
        ' check further down can see whether the re-read changed them.
        lasercode = ""
        laste = ""

        lasercode = voirdroitscomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC)
        laste = nocontratcomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMC)

        typeconv = ""
        libmutuelleencours = ""
        montantmodifie_ts = ""
        montantmodifie_tx = ""

        ' In card re-read mode, oldnum and oldnompre are first set to the current patient. After
        ' lire_carte_vitale, a mismatch with them means another card was read.
        If Formsoin.mdfse(0).Checked Then
            oldnum = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
            oldnompre = VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM)
            Cursor.Current = declare32.vbnormal
            ' For read types 1 and 2, the card is re-read when the computed reading date differs
            ' from datelecturevitale. It is also re-read when the first entry date is earlier than
            ' the last reading, for example an entry dated before the card was read.
            If VITALE_TYPE_LECTURE = 1 Or VITALE_TYPE_LECTURE = 2 Then
                If IsDate(datelecturevitale) Then
                    If IsDate(date_de_reference_AMO) Then
                        datelecturecalculee = determinedatelecturevitale(typps, situcps(situec).Fields(13), date_de_reference_AMO, facfse.ident.datpres, saisiefse(0).datesaisie, typeconv) '' La carte vitale a pu évoluer entre la date de recup de droits et le jour de la facture
                        If Not datelecturecalculee = datelecturevitale Then
                            lire_carte_vitale(fMainForm.timervitale)
                        End If
                    End If
                    If IsDate(saisiefse(0).datesaisie) Then
                        If CDate(saisiefse(0).datesaisie) < datelecturevitale Then
                            lire_carte_vitale(fMainForm.timervitale)
                        End If
                    End If
                End If
            End If
            ' With CMU ticked or the mutuelle forced, the current contract label is kept before
            ' the re-read. Read type 2 keeps what the card returns. Other types write the kept
            ' label back. Read type 0 re-reads on both branches.
            If (Formsoin.CMU.CheckState = System.Windows.Forms.CheckState.Checked) Or facfse.ident.mutuelleforcee Then
                libmutuelleencours = nocontratcomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMC)
                If VITALE_TYPE_LECTURE = 0 Then
                    lire_carte_vitale(fMainForm.timervitale)
                End If
                If VITALE_TYPE_LECTURE = 2 Then ''' On ne connait pas la date de reference de la mutuelle
                Else
                    VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = libmutuelleencours
                End If
            Else
                If VITALE_TYPE_LECTURE = 0 Then
                    lire_carte_vitale(fMainForm.timervitale)
                End If
            End If
            ' If the re-read found no card, the save is refused and the patient memory is cleared.
            If vitpresente = False Then
                Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox("Problème de lecture de la carte VITALE. Relisez-la (Fonction F2) et confirmez l'enregistrement")
                meffsee = -1
                oldnum = 99999999
                oldnompre = ""
                Exit Function
            End If
            If oldnum <> VITALE.assure.Fields(VITALE_NUMERO_IMMAT) Or oldnompre <> VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) Then
                Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox("La carte VITALE a été relue et le nom ou le prénom sont différents. Vérifiez les éléments et confirmez l'enregistrement")
                meffsee = -1
                Exit Function
            End If
            ' todrefvitale becomes True only when actserie is unticked; it is passed to
            ' rech_date_AMO. Any result other than 1 falls back to date_de_reference_AMO.
            If Formsoin.actserie.CheckState = System.Windows.Forms.CheckState.Checked Then
            Else
                todrefvitale = True
            End If
            retoursttsdate = Tauremb.rech_date_AMO(CStr(date_de_reference_AMO), facfse.ident.datpres, CStr(facfse.ident.datfse), typps, situcps(situec).Fields(13), todrefvitale, CStr(date_de_reference_AMO), datedetermineevitale, VITALE.assure.Fields(VITALE_CODE_REGIME))
            If Not retoursttsdate = 1 Then
                datedetermineevitale = date_de_reference_AMO
            Else
            End If
            ' The sheet is flagged CMU but the CMU box is unticked and CMU is not forced. If
            ' contratCMU140 returns False, the CMU rights are taken as lost: both
            ' third-party-payment boxes and widentct are cleared, the contract is reset, and the
            ' save is refused.
            If (facfse.ident.topcmu And Formsoin.CMU.CheckState = System.Windows.Forms.CheckState.Unchecked And cbvforcagecmu = False) Then
                If contratCMU140(benec, recalculcomplementaire, facfse.ident.cc.modegestion, montantmodifie_ts, montantmodifie_tx, datedetermineevitale, "") = False Then
                    Cursor.Current = System.Windows.Forms.Cursors.Default
                    MsgBox("La carte VITALE a été relue et les droits CMU ont changé. Vérifiez les éléments et confirmez l'enregistrement")
                    widentct = 0
                    Formsoin.tpcomp.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Formsoin.tpamo.CheckState = System.Windows.Forms.CheckState.Unchecked
                    razcontratcomp()
                    meffsee = -1
                    oldnum = 99999999
                    oldnompre = ""
                    Exit Function
                End If
            End If
            ' For a non-CMU sheet with no AMO forcing in management mode 1 and an unmodified
            ' contract, a True from contratCMU140 is accepted only for recalculcomplementaire 10,
            ' 11 or 30. It is also accepted for 31 when repcomplementaireseparee is not 6. For
            ' example, 31 with 5 goes on, 31 with 6 refuses, and 20 refuses.
            If facfse.ident.topcmu = False And Not (siforcageAMO("N") And facfse.ident.cc.modegestion = 1) And cbvcontratmodifie = False Then
                If contratCMU140(benec, recalculcomplementaire, facfse.ident.cc.modegestion, montantmodifie_ts, montantmodifie_tx, datedetermineevitale, "") Then
                    If Not recalculcomplementaire = 10 And Not recalculcomplementaire = 11 And Not recalculcomplementaire = 30 Then
                        If recalculcomplementaire = 31 And repcomplementaireseparee <> 6 Then
                        Else
                            Cursor.Current = System.Windows.Forms.Cursors.Default
                            MsgBox("La carte VITALE a été relue et les droits CMU ont changé. Vérifiez les éléments et confirmez l'enregistrement")
                            meffsee = -1
                            oldnum = 99999999
                            oldnompre = ""
                            Exit Function
                        End If
                    End If
                End If
            End If

            ' Compares the rights code and contract after the re-read with those saved before it.
            ' A change refuses the save unless TopM is ticked or the mutuelle is forced. If the
            ' rights are now "N", supplementary third-party payment is switched off on the form
            ' and on the invoice.
            If (lasercode <> voirdroitscomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC) Or laste <> nocontratcomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMC)) And (Formsoin.TopM.CheckState <> System.Windows.Forms.CheckState.Checked) And facfse.ident.mutuelleforcee = False Then
                Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox("La carte VITALE a été relue et les droits ont changé. Vérifiez les éléments et confirmez l'enregistrement")
                If voirdroitscomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC) = "N" Then
                    Formsoin.tpcomp.CheckState = System.Windows.Forms.CheckState.Unchecked
                    facfse.ident.tpcomp = "N"
                End If
                meffsee = -1
                oldnum = 99999999
                oldnompre = ""
                Exit Function
            End If
            If Formsoin.signature140(2).Checked = False Then
            End If
        End If

        ' Recomputes the current line, the reimbursement bases and the sheet totals.
        ' forcagelecture stays True through the calculation and is cleared only on the success
        ' path, just before the return.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        chgdetfds(pfds.oligec)
        forcagelecture = True
        calculbasetauxremb()
        calcultotfds()
        Cursor.Current = System.Windows.Forms.Cursors.Default

        txachoix = ""
        ' Prefixes a banner to the confirmation text. The test check runs second, so a card
        ' matching both the demo and the test values shows only "CARTE DE TEST".
        If VITALE.assure.Fields(VITALE_CODE_REGIME) = "01" And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "999" And _
           VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "9999" Then
            txachoix = "CARTE DE DEMONSTRATION" & vbCrLf & vbCrLf
        End If
        If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "349" Or VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0349" Then
            txachoix = "CARTE DE TEST" & vbCrLf & vbCrLf
        End If
        lchoixfseen = ""
        montantmodifie_tx = ""
        ' lchoixfseen collects extra warnings added to the end of the confirmation text: AMO base
        ' forcing, and supplementary amounts worked out without the STS engines when third-party
        ' payment is on a non-CMU sheet.
        If forcagemontantaindiquer Then
            lchoixfseen = vbCrLf & vbCrLf & "FORCAGE BASE DE REMBOURSEMENT ASSURANCE MALADIE OBLIGATOIRE" & vbCrLf
        End If
        If PSutilisationSTS = False Then
            If Formsoin.tpcomp.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Not facfse.ident.topcmu Then
                    lchoixfseen = lchoixfseen & vbCrLf & "Attention, les montants de la part complémentaire proposés ne sont pas issus des moteurs de tarification SESAM-Vitale"
                End If
            End If
        End If

        ' The confirmation appears only when the ini option opctou is non-zero. There are four
        ' texts: with or without third-party payment, and devisetarif 0 (amount in FRF plus its
        ' euro conversion) or otherwise (amount in euros, plus FRF when montantenfranc is set).
        ' montantmodifie_tx is reused to hold that FRF text.
        If Not GetPrivateProfileint("options", "opctou", 0, tcecini) = 0 Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            If Formsoin.tpamo.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                If devisetarif = 0 Then
                    kquel = CInt(MsgBox(txachoix & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " FRF (soit " & VB6.Format(franceuro(facfse.ident.mtdu), "#######0.00") & " Euros)" & vbLf & vbCr & "et tiers payant" & lchoixfseen, MsgBoxStyle.OkCancel))
                Else
                    If Not GetPrivateProfileint("options", "montantenfranc", 0, tcecini) = 0 Then
                        montantmodifie_tx = "(soit " & VB6.Format(eurofranc(facfse.ident.mtdu), "#######0.00") & " FRF)"
                    Else
                        montantmodifie_tx = ""
                    End If
                    kquel = CInt(MsgBox(txachoix & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " Euro " & montantmodifie_tx & vbCrLf & "et tiers payant" & lchoixfseen, MsgBoxStyle.OkCancel))
                End If
            Else
                If devisetarif = 0 Then
                    kquel = CInt(MsgBox(txachoix & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " FRF (soit " & VB6.Format(franceuro(facfse.ident.mtdu), "#######0.00") & " Euros)" & lchoixfseen, MsgBoxStyle.OkCancel, "Confirmation de l'enregistrement"))
                Else
                    If Not GetPrivateProfileint("options", "montantenfranc", 0, tcecini) = 0 Then
                        montantmodifie_tx = "(soit " & VB6.Format(eurofranc(facfse.ident.mtdu), "#######0.00") & " FRF)"
                    Else
                        montantmodifie_tx = ""
                    End If
                    kquel = CInt(MsgBox(txachoix & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " Euro " & montantmodifie_tx & vbCrLf & lchoixfseen, MsgBoxStyle.OkCancel, "Confirmation de l'enregistrement"))
                End If
            End If
            ' Cancel refuses the save and clears the patient memory.
            If kquel = MsgBoxResult.Cancel Then
                meffsee = -1
                oldnum = 99999999
                oldnompre = ""
                Exit Function
            End If
        End If
        ' With opcmd or opctou set, compares the new totals with the amounts saved at entry. A
        ' changed amount due always refuses and calls chdonfds, whatever the answer. A change in
        ' the total alone goes on if the user presses OK. For example, a total going from 30 to 32
        ' with the amount due unchanged continues on OK.
        loptscmd = GetPrivateProfileint("options", "opcmd", 0, tcecini) <> 0
        If (loptscmd Or GetPrivateProfileint("options", "opctou", 0, tcecini) <> 0) And (mtotremb <> facfse.ident.mttotal Or mduremb <> facfse.ident.mtdu) Then
            Cursor.Current = System.Windows.Forms.Cursors.Default
            If Formsoin.tpamo.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                kquel = CInt(MsgBox("ATTENTION MONTANT SOLDE A PAYER MODIFIE !" & vbCrLf & "(Les droits du patient ont été réexaminés en fonction des données de la FSE)" & vbCrLf & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " et tiers payant", MsgBoxStyle.OkCancel))
            Else
                kquel = CInt(MsgBox("ATTENTION MONTANT SOLDE A PAYER MODIFIE !" & vbCrLf & "(Les droits du patient ont été réexaminés en fonction des données de la FSE)" & vbCrLf & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé de " & VB6.Format(facfse.ident.mtdu, "#######0.00"), MsgBoxStyle.OkCancel))
            End If
            If mduremb <> facfse.ident.mtdu Or kquel = MsgBoxResult.Cancel Then
                chdonfds()
                meffsee = -1
                oldnum = 99999999
                oldnompre = ""
                Exit Function
            End If
        End If

        ' A negative result from mise_en_forme_fse clears the patient memory so the next try is
        ' not taken as a repeat. The result is returned through CShort, so it must fit in a Short.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        lail = mise_en_forme_fse()
        If lail < 0 Then
            oldnum = 99999999
            oldnompre = ""
        End If
        forcagelecture = False
        meffsee = CShort(lail)

    End Function
End Module
