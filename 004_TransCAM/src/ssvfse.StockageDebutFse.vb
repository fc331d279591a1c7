' Builds the start of an FSE (electronic care claim) and its stored record from shared module
' state. creation_stockage_fse copies invoice identity, Vitale card data, the current CPS
' situation and form choices into sto_fse, then saves it with CreerStockage.
' mise_en_forme_debut_fse writes header segments through the mef_1xxx routines in a fixed order.
' mise_en_forme_ligne_fse_CCAM does the same for one CCAM act line and adds to running totals.
' Every routine reads module-level state such as facfse, VITALE, situcps(situec), benec and
' indicefse, which must already be set, and passes back the first negative code it receives.
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.ServiceModel
Partial Module ssvfse


    'cette procedure doit etre la premiere appelee pour la creation de la fse
    Public Sub creation_stockage_fse()
        ' Most fields are copied straight from facfse.ident, so the invoice identity must be
        ' complete before this runs.
        sto_fse.datfse = facfse.ident.datfse
        sto_fse.nopatient = identpatient
        ' Names come from the beneficiary at index benec, but the registration number on the next
        ' lines comes from the insured person's record.
        sto_fse.nompatient = VITALE.benef(benec).Fields(VITALE_NOM_PATRO)
        sto_fse.prenompatient = VITALE.benef(benec).Fields(VITALE_PRENOM)
        sto_fse.nosecu = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        sto_fse.aldfse = facfse.ident.aldfse
        sto_fse.accfse = facfse.ident.accfse
        sto_fse.tpamo = facfse.ident.tpamo
        sto_fse.tpcomp = facfse.ident.tpcomp
        sto_fse.lieuexec = facfse.ident.lieuexecfse
        sto_fse.carnetm = facfse.ident.carnetm
        sto_fse.atnbjours = facfse.ident.atnbjours
        sto_fse.atdatefin = facfse.ident.atdatefin
        sto_fse.datpres = facfse.ident.datpres
        sto_fse.idprescripteur = facfse.ident.idprescripteur
        sto_fse.idprescription = facfse.ident.idprescription
        ' Cancellation data is cleared: no cancelled number, and the date is set to OLE date zero
        ' (30 Dec 1899).
        sto_fse.nofseann = Nothing
        sto_fse.datefseann = DateTime.FromOADate(0)
        sto_fse.nomprescrip = facfse.ident.nomprescrip
        sto_fse.codepraticien = identtableprat
        sto_fse.fsesignee = Nothing


        ' The first checked option wins, in this order, so signature140(2) outranks every mdfse
        ' choice; with none checked the type is "I".
        If Formsoin.signature140(2).Checked Then
            sto_fse.typefs = "D"
        ElseIf Formsoin.mdfse(0).Checked Then
            sto_fse.typefs = "E"
        ElseIf Formsoin.mdfse(1).Checked Then
            sto_fse.typefs = "S"
        ElseIf Formsoin.mdfse(4).Checked Then
            sto_fse.typefs = "T"
        ElseIf Formsoin.mdfse(2).Checked Then
            sto_fse.typefs = "G"
        Else
            sto_fse.typefs = "I"
        End If

        ' The emitter number joins the identifier and its key as text, so "12345678" and "9" give
        ' "123456789", while cleidentps keeps the key as a number (Val gives 0 for text that is
        ' not numeric).
        sto_fse.identps = situcps(situec).Fields(8)
        sto_fse.cleidentps = Val(situcps(situec).Fields(9))
        sto_fse.nomprat = bloc1cps.Fields(5)
        ' Asc takes the character code of the first character of field 0; an empty field raises an
        ' error here.
        sto_fse.nositu = Asc(situcps(situec).Fields(0))
        sto_fse.noemetteur = situcps(situec).Fields(8) & situcps(situec).Fields(9)
        sto_fse.raisonsoc = situcps(situec).Fields(7)
        sto_fse.centreinfo = VITALE.centreinfo
        ' In replacement mode, the emitter number built above is replaced by the trimmed
        ' identifier and key of the replaced practitioner.
        If moderemplacement = 1 Then
            sto_fse.idremplacant = identtableprat
            sto_fse.noemetteur = Trim$(identremplace) + cleidentremplace
        End If

        sto_fse.type_ident_structure = situcps(situec).Fields(4)
        sto_fse.ident_structure = situcps(situec).Fields(5)
        sto_fse.cle_ident_structure = situcps(situec).Fields(6)
        ' The ini file tcecini is read with a default of 0. When transfertversoct is 1, every
        ' branch gives "1". Otherwise dressfse gives "2", DRE gives "3" and anything else gives
        ' "1", with dressfse tested first.
        If GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then
            If Formsoin.dressfse.CheckState = CheckState.Checked Then
                sto_fse.type_facture = "1"
            ElseIf Formsoin.DRE.CheckState = CheckState.Checked Then
                sto_fse.type_facture = "1"
            Else
                sto_fse.type_facture = "1"
            End If
        Else
            If Formsoin.dressfse.CheckState = CheckState.Checked Then
                sto_fse.type_facture = "2"
            ElseIf Formsoin.DRE.CheckState = CheckState.Checked Then
                sto_fse.type_facture = "3"
            Else
                sto_fse.type_facture = "1"
            End If
        End If

        ' Regime "01" with caisse "999" and centre "9999" gives "D". Otherwise caisse "349" or
        ' centre "0349" gives "T", so regime "02" with caisse "349" is "T". All other cases give
        ' "R".
        If (VITALE.assure.Fields(VITALE_CODE_REGIME) = "01" And _
        VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "999" And _
        VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "9999") Then
            sto_fse.type_de_flux = "D"
        ElseIf VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "349" Or _
        VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0349" Then
            sto_fse.type_de_flux = "T"
        Else
            sto_fse.type_de_flux = "R"
        End If

        sto_fse.TRIBORDEREAU = codetribordereau(VITALE.assure.Fields(VITALE_CODE_REGIME))
        ' The birth date is read as yyyymmdd and rewritten as dd/mm/yyyy, so "19850312" becomes
        ' "12/03/1985".
        sto_fse.NAISSBENEF = Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & _
        Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & _
        "/" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)
        ' The value returned by CreerStockage for the "stockage" table is kept in the nofse slot
        ' of the current FSE, indicefse.
        facfse.ident.nofse(indicefse) = CreerStockage(bdd, "stockage", sto_fse)
    End Sub
    ''' <summary>
    ''' Builds the sort code as a letter followed by the regime: "01" gives "A01", "02" gives "G02",
    ''' "03" gives "I03", "95" gives "W95" and "10" gives "Z10". The "91" To "99" range is a text
    ''' comparison under Option Compare Text.
    ''' </summary>
    Function codetribordereau(ByRef regime) As String
        Select Case regime
            Case "01"
                Return "A" & regime
            Case "02"
                Return "G" & regime
            Case "03"
                Return "I" & regime
            Case "91" To "99"
                Return "W" & regime
            Case Else
                Return "Z" & regime
        End Select
    End Function
    ''' <summary>
    ''' Returns 1 when every segment is written, or else the first negative code. When poursts is
    ''' True, the 1180 check is entered whenever psconcerneparcours holds, and the 1450 stock
    ''' segment is skipped.
    ''' </summary>
    Public Function mise_en_forme_debut_fse(ByRef poursts As Boolean) As Short
        Dim sup As Integer
        Dim tmp As Short
        Dim code_saisie As Short
        Dim indforcage As Short
        ' fseEnrichie is module-level, so it is reset before segments are built; this stops a
        ' value from an earlier FSE from reaching the conditions on complementary cover below.
        fseEnrichie = False
        tmp = mef_1110() 'renseignement de l'entete 1110
        If tmp < 0 Then
            Return tmp
        End If
        code_saisie = Asc(fsessv(0).Fields(3))
        tmp = mef_1120() 'renseignement de la liste des seances fse
        If tmp < 0 Then
            Return tmp
        End If
        tmp = mef_1130() 'renseignement du bloc de l'executant
        If tmp < 0 Then
            Return tmp
        End If
        ' Segment 1140 depends on situation field 5, and segments 1150 and 1151 both depend on
        ' field 10.
        If situcps(situec).Fields(5) <> "" Then
            tmp = mef_1140() 'renseignement de la lettre clé de l'executant dans le cas ou l'on possede le champs S.E
            If tmp < 0 Then
                Return tmp
            End If
        End If
        If situcps(situec).Fields(10) <> "" Then
            tmp = mef_1150() 'renseignement de la raison sociale d'execution
            If tmp < 0 Then
                Return tmp
            End If
            tmp = mef_1151() 'renseignement de la structure d'execution
            If tmp < 0 Then
                Return tmp
            End If
        End If
        ' VB's And does not short-circuit, so all three tests are always evaluated. The NIR
        ' segment also needs the beneficiary's certified-NIR field to be non-empty.
        If vitpresente And VITALE_NIR_CERTIFIE <> 0 And VITALE_TYPE_LECTURE = 2 Then
            If VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE) <> "" Then
                tmp = mef_1160() 'renseignement du nir
                If tmp < 0 Then
                    Return tmp
                End If
            End If
        End If
        If psconcerneparcours Then
            If poursts Or (dernieremiseenforme And facfse.ident.couvfse(indicefse).soumisparcours) Then
                ' Or does not short-circuit, so choixurgence() is called here even when IPS or
                ' topMT is already filled.
                If Trim$(facfse.ident.IPS) <> "" Or Trim$(facfse.ident.topMT) <> "" Or choixurgence() Then
                    tmp = mef_1180() 'renseignement de l'identifiant personne soin
                    If tmp < 0 Then
                        Return tmp
                    End If
                End If
            End If
        End If
        ' When datpres is not a date, no routine runs and tmp keeps the last non-negative result,
        ' so the check below passes.
        If typps = "A" Or typps = "H" Or situcps(situec).Fields(13) = "21" Then
            If facfse.ident.benevole Then
                If IsDate(facfse.ident.datpres) Then
                    tmp = mef_1214() 'renseignement du nom et prenom du prescripteur
                End If
            ElseIf facfse.ident.salarie Then
                If IsDate(facfse.ident.datpres) Then
                    tmp = mef_1213() 'renseignement du nom et prenom du prescripteur
                End If
            Else
                If IsDate(facfse.ident.datpres) Then
                    tmp = mef_1211() 'renseignement du nom et prenom du prescripteur
                End If
            End If

            If tmp < 0 Then
                Return tmp
            End If

        End If

        ' Inside this block typps is already "R" and the code is not "21", so only the actserie
        ' box matters in the last part of the condition.
        If typps = "R" And situcps(situec).Fields(13) <> "21" Then
            If situcps(situec).Fields(13) = "18" Or situcps(situec).Fields(13) = "19" Or situcps(situec).Fields(13) = "36" _
             Or (Formsoin.actserie.CheckState = CheckState.Checked And typps = "R" And situcps(situec).Fields(13) <> "21") Then
                tmp = mef_1212() 'renseignement du nom et prenom du prescripteur
                If tmp < 0 Then
                    Return tmp
                End If
            Else
                If facfse.ident.datpres <> "" Then
                    If IsDate(facfse.ident.datpres) Then
                        If facfse.ident.idprescripteur <> "" Then
                            tmp = mef_1211() 'renseignement du nom et prenom du prescripteur
                        Else
                            ' With no prescriber identifier, the practitioner's own identifier and
                            ' key are written into facfse.ident, and later readers see that value.
                            facfse.ident.idprescripteur = (situcps(situec).Fields(8) & situcps(situec).Fields(9))
                            tmp = mef_1211() 'renseignement du nom et prenom du prescripteur

                        End If
                        If tmp < 0 Then
                            Return tmp
                        End If
                    End If
                End If
            End If
        End If
        If typps = "R" Then
            tmp = mef_1220() 'renseignement de l'identifiant du patient
            If tmp < 0 Then
                Return tmp
            End If
        End If
        tmp = mef_1230() 'renseignement de la ref pai
        If tmp < 0 Then
            Return tmp
        End If
        tmp = mef_1310() 'renseignement de l'entete de la deuxieme partie de la fse(affiliationOC et OC)
        If tmp < 0 Then
            Return tmp
        End If
        ' With gestiontopm set, a checked TopM writes only 1322. Otherwise 1321 is written, then
        ' 1330 unless CMU, coordinated cover, referent agreement or an AME contract applies under
        ' modegestion 1. Without gestiontopm, both 1321 and 1330 are written whenever
        ' complementary cover is involved.
        If gestiontopm Then
            If facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = CheckState.Checked Or Formsoin.dressfse.CheckState = CheckState.Checked Or fseEnrichie _
            Or GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then
                If Formsoin.TopM.CheckState = CheckState.Checked Then
                    tmp = mef_1322()
                Else

                    tmp = mef_1321()
                    If tmp < 0 Then
                        Return tmp
                    End If
                    ' The branch is empty on purpose so that 1330 is skipped; nocontratcomp is
                    ' always evaluated because Or does not short-circuit.
                    If (facfse.ident.topcmu = True And facfse.ident.cc.modegestion = 1) Or facfse.ident.tpcoordonne _
              Or (Formsoin.conventionreferentnew.CheckState = CheckState.Checked And facfse.ident.cc.modegestion = 1) _
              Or (nocontratcomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMC) = NO_CONTRAT_AME And facfse.ident.cc.modegestion = 1) Then

                    Else
                        tmp = mef_1330() 'renseignement de la caisse
                    End If
                End If
                If tmp < 0 Then
                    Return tmp
                End If
            End If
        Else

            If facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = CheckState.Checked Or Formsoin.dressfse.CheckState = CheckState.Checked Or fseEnrichie _
            Or GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then
                tmp = mef_1321()
                If tmp < 0 Then
                    Return tmp
                End If

                tmp = mef_1330()
                If tmp < 0 Then
                    Return tmp
                End If
            End If
        End If
        tmp = mef_1410() 'renseignement de l'entete de la troisieme partie de la fse(le prescripteur)
        If tmp < 0 Then
            Return tmp
        End If
        ' The prescriber segment is written when avecAdr is set, when fsevalid is not "O", or when
        ' SMGfse is "O".
        If facfse.ident.avecAdr Or facfse.ident.fsevalid <> "O" Or facfse.ident.SMGfse = "O" Then
            tmp = mef_1420() 'renseignement du prescripteur
            If tmp < 0 Then
                Return tmp
            End If
        End If
        If Not Formsoin._mdfse_2.Checked Then
            ' Invoice forcing is written when there is at least one AMO or one AMC forcing.
            If facfse.ident.nbforcageFACAMO > 0 Or facfse.ident.nbforcageFACAMC > 0 Then
                tmp = mef_1440() 'renseignement des forcage de facture
                If tmp < 0 Then
                    Return tmp
                End If


            End If
        End If


        ' The stock-number segment needs a call that is not for STS, complementary cover and
        ' utilisationSTS all at once.
        If Not poursts Then
            If facfse.ident.tpcomp = "O" Or Formsoin.dressfse.CheckState = CheckState.Checked Or Formsoin.DRE.CheckState = CheckState.Checked Or fseEnrichie _
            Or GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then
                If utilisationSTS Then
                    tmp = mef_1450() 'renseignement du numero de stock
                    If tmp < 0 Then
                        Return tmp
                    End If
                End If
            End If
        End If
        ' These four closing segments are written every time, in this order, stopping at the first
        ' failure.
        tmp = mef_1511() 'renseignement de la deuxieme partie de la premiere partie de la fse
        If tmp < 0 Then Return tmp
        tmp = mef_1512() 'renseignement la deuxieme partie de la deuxieme partie de la fse
        If tmp < 0 Then Return tmp
        tmp = mef_1513() 'renseignement la deuxieme partie de la troisieme partie de la fse
        If tmp < 0 Then Return tmp
        tmp = mef_1515() 'renseignement de la quatrieme partie de la fse
        If tmp < 0 Then Return tmp
        Return 1
    End Function
    ''' <summary>
    ''' Formats one act line, chosen by indfse1 (the entry in saisiefse) and indfse2 (its position
    ''' in prestfac), which together select the facfse.prest record. Returns 1 or the first negative
    ''' code.
    ''' </summary>
    Public Function mise_en_forme_ligne_fse_CCAM(ByRef modeCalculSTS As Boolean) As Short
        Dim compteur As Short
        Dim nbf As Short
        Dim indcotation As Short
        Dim tmp As Short
        ' Amounts are rounded by arrondi1 before they are added. The billed amount is SMGRMT when
        ' rsmg is set, otherwise montantpaye.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rsmg Then
            montantf1910 = montantf1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).SMGRMT)
        Else
            montantf1910 = montantf1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).montantpaye)
        End If
        montantr1910 = montantr1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembamo)
        ' The remainder comes from the running totals, so billed 30 then 25 (55) with reimbursed
        ' 21 then 17.5 (38.5) gives 16.5. Nothing here resets these totals between FSEs.
        montanta1910 = montantf1910 - montantr1910
        ' This test omits fseEnrichie and the transfer option, unlike the header's complementary
        ' condition.
        If facfse.ident.tpcomp = "O" Or Formsoin.DRE.CheckState = CheckState.Checked Or Formsoin.dressfse.CheckState = CheckState.Checked Then
            montantc1910 = montantc1910 + arrondi1(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp)
        End If

        ' noprest is advanced before 1610, so corr_prest maps this line number to its entry (row
        ' 1) and its prestation (row 2).
        noprest = noprest + 1
        corr_prest(1, noprest) = indfse1
        corr_prest(2, noprest) = indfse2
        tmp = mef_1610CCAM() 'renseignement du segment 1610
        If tmp < 0 Then
            Return tmp
        End If
        ' The 1820 segment is skipped when either matfse or acctfse is "O".
        If facfse.ident.matfse <> "O" And facfse.ident.acctfse <> "O" Then
            tmp = mef_1820CCAM()
            If tmp < 0 Then
                Return tmp
            End If
        End If
        If Trim$(facfse.prest(saisiefse(indfse1).prestfac(indfse2)).ep) <> "" Then
            tmp = mef_1840() 'renseignement du segment 1845 en connaissant le montant ep
            If tmp < 0 Then
                Return tmp
            End If
        End If
        If typps = "R" Or typps = "B" Then
            ' The line executant segment is written only for R or B practitioners that have a
            ' non-blank line identifier.
            If Trim$(saisiefse(indfse1).executantligne.numident) <> "" Then
                tmp = mef_1870() 'renseignement du numero d'identification dans le segment 1875 lorsque le type de ps est R
                If tmp < 0 Then
                    Return tmp
                End If
            End If
        End If
        If Trim$(saisiefse(indfse1).lieuexercice) <> "" Then
            tmp = mef_1880() 'renseignement du lieu d'exercice entre crochets
            If tmp < 0 Then
                Return tmp
            End If
        End If
        If Trim$(saisiefse(indfse1).identreseau) <> "" Then
            tmp = mef_1890() 'renseignement du lieu d'exercice en dehors des crochets
            If tmp < 0 Then
                Return tmp
            End If
        End If
        tmp = mef_2000()
        If tmp < 0 Then
            Return tmp
        End If
        ' When 2010 is skipped, tmp still holds the non-negative result of 2000, so the check
        ' below passes.
        If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).rembcomp = 0 And Formsoin.tpcomp.CheckState = CheckState.Checked Then

        Else
            tmp = mef_2010()
        End If
        If tmp < 0 Then
            Return tmp
        End If

        tmp = mef_2020(indfse1, indfse2)
        If tmp < 0 Then
            Return tmp
        End If
        If saisiefse(indfse1).preventioncommune Then
            tmp = mef_2030()
            If tmp < 0 Then
                Return tmp
            End If

        End If
        tmp = mef_2100()
        If tmp < 0 Then
            Return tmp
        End If
        tmp = mef_2200()
        If tmp < 0 Then
            Return tmp
        End If

        tmp = mef_3710(modeCalculSTS, indfse1, indfse2)
        If tmp < 0 Then
            Return tmp
        End If
        nbf = facfse.prest(saisiefse(indfse1).prestfac(indfse2)).nbforcageCCAM
        ' A forcing count of zero gives no iterations, and blank forcing entries are passed over;
        ' 3530 receives the 1-based forcing index.
        For compteur = 1 To nbf
            If facfse.prest(saisiefse(indfse1).prestfac(indfse2)).forcageCCAM(compteur) <> "" Then

                tmp = mef_3530(compteur)
                If tmp < 0 Then
                    Return tmp
                End If
            End If

        Next
        Return 1 'tout s'est bien passe

    End Function
End Module
