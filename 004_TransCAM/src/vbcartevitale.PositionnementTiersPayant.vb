' Reads the Vitale card data in VITALE and the invoice identification in facfse.ident to decide
' beneficiary rights and tiers-payant settings on Formsoin. Option Compare Text makes every string
' comparison here ignore case, Select Case included. razcontratcomp clears the complementary
' contract and then calls majongpat so the form's labels mirror facfse.ident.
' positionnement_tiers_payant runs a fixed sequence of rules that check or clear boxes, and it
' calls majongpat after changing topcmu. The conversion routines rebuild assurecomp131 as a type
' 101 block from VITALE.assure, and the structures hold the per-beneficiary card groups whose
' period arrays the loops read from index 1.
Option Compare Text
Imports InterfaceSSV
Imports System.ServiceModel.Description
Imports TransCAM.tagssv
Imports TransCAM.Strfse

Partial Module vbcartevitale

    ''' <summary>
    ''' Returns True only when VITALE_TYPE_LECTURE is 2 and, among the beneficiary's percc periods,
    ''' the one just before the last has a Fields(3) ending in "03" while the last does not. Read
    ''' modes 0 and 1 give False. Example: nbpercc = 3 with codes ending "03", "03", "01" gives True
    ''' at I = 2. With nbpercc = 1, index tailleTab - 1 is 0 and is never reached, so the result is
    ''' False.
    ''' </summary>
    Public Function onestenfindematernite(benef As Integer, refDate As Date) As Boolean

        Dim finMat1Date, finMat2Date As Date
        Dim tailleTab As Short
        Dim I As Short
        Dim resultat As Boolean = False

        Select Case VITALE_TYPE_LECTURE
            Case 0
            Case 1
            Case 2

                tailleTab = VITALE.cbenef(benef).nbpercc

                For I = 1 To tailleTab

                    ' Empty period bounds become open-ended dates, 01/01/1800 for the start and
                    ' 31/12/3999 for the end; non-empty ones go through cvdatejjmmaaaa before
                    ' CDate.
                    If VITALE.cbenef(benef).percc(I).Fields(0) = "" Then
                        finMat1Date = CDate("01/01/1800")
                    Else
                        finMat1Date = CDate(cvdatejjmmaaaa(VITALE.cbenef(benef).percc(I).Fields(0)))
                    End If
                    If VITALE.cbenef(benef).percc(I).Fields(1) = "" Then
                        finMat2Date = CDate("31/12/3999")
                    Else
                        finMat2Date = CDate(cvdatejjmmaaaa(VITALE.cbenef(benef).percc(I).Fields(1)))
                    End If

                    ' Only the last two characters of Fields(3) are compared, so any code ending
                    ' in "03" qualifies; the check on the final period reads percc(tailleTab)
                    ' directly instead of waiting for the next iteration.
                    If Right(VITALE.cbenef(benef).percc(I).Fields(3), 2) = "03" Then
                        If I = tailleTab - 1 Then
                            If Right(VITALE.cbenef(benef).percc(tailleTab).Fields(3), 2) <> "03" Then
                                resultat = True
                                Exit For
                            End If
                        Else
                        End If
                    End If


                Next

        End Select
        Return resultat

    End Function
    ''' <summary>
    ''' Clears every complementary contract field in facfse.ident.cc, the CMU flag and the mutual
    ''' contract number, then calls majongpat so the form shows the cleared values.
    ''' </summary>
    Public Sub razcontratcomp()

        facfse.ident.topcmu = False
        Mutuelles.enrmut.nocontrat = ""
        facfse.ident.cc.aiguillage = ""
        facfse.ident.cc.contrat = ""
        facfse.ident.cc.contratEDI = "" '#258
        facfse.ident.cc.criteresecondaire = ""
        facfse.ident.cc.domaine = ""
        facfse.ident.cc.hote = ""
        facfse.ident.cc.identifiantassureAMC = ""
        facfse.ident.cc.indictrt = ""
        facfse.ident.cc.modegestion = 0
        facfse.ident.cc.noadherent = ""
        facfse.ident.cc.normeretour = ""
        facfse.ident.cc.operateurreglement = ""
        facfse.ident.cc.piecejustif = ""
        ' Reset to a space-filled string rather than an empty one, unlike the neighbouring fields.
        facfse.ident.cc.referencejustif = "                "
        facfse.ident.cc.Routage = ""
        facfse.ident.cc.service = ""
        ' A contract type of "01" survives the reset; any other type is blanked.
        If facfse.ident.cc.typecontrat <> "01" Then facfse.ident.cc.typecontrat = ""
        facfse.ident.cc.typeconvention = ""
        facfse.ident.cc.typeservice = ""
        facfse.ident.cc.desactivationSTS = False
        facfse.ident.cc.nonaccordAMO = "" '#199
        facfse.ident.tpcoordonne = False '#199
        facfse.ident.cc.numeroAMC = "" '#273
        majongpat()

    End Sub

    ''' <summary>
    ''' Copies topcmu, contract, management mode and processing indicator from facfse.ident onto the
    ''' Formsoin boxes and rebuilds both forcing strings. Each forcing list is concatenated from
    ''' index 1 to its count with no separator, so forcageFACAMO(1) = "A" and (2) = "B" give "AB"; a
    ''' count of 0 leaves the box empty.
    ''' </summary>
    Public Sub majongpat()

        If facfse.ident.topcmu = True Then
            Formsoin.topcmu.Text = "TOPCMU"
        Else
            Formsoin.topcmu.Text = ""
        End If
        Formsoin.idmut.Text = facfse.ident.cc.contrat
        Formsoin.modegestion.Text = facfse.ident.cc.modegestion
        Formsoin.indictrt.Text = facfse.ident.cc.indictrt
        ' The boxes are emptied first so that repeated calls do not append to the previous text.
        Formsoin.forcagesamo.Text = ""
        Formsoin.forcagescomp.Text = ""
        Dim i As Short
        For i = 1 To facfse.ident.nbforcageFACAMO
            Formsoin.forcagesamo.Text = Formsoin.forcagesamo.Text & facfse.ident.forcageFACAMO(i)
        Next
        For i = 1 To facfse.ident.nbforcageFACAMC
            Formsoin.forcagescomp.Text = Formsoin.forcagescomp.Text & facfse.ident.forcageFACAMC(i)
        Next
    End Sub

    ''' <summary>
    ''' Chooses the reference date for reading the card from the practitioner type and specialty,
    ''' and writes the matching caption into libelle, the only ByRef argument it changes. A
    ''' candidate string is used only if IsDate accepts it and its year is after 1900; otherwise
    ''' datderprest is returned, so datpres = "01/01/1900" falls back to the prestation date. A
    ''' typeps other than R, A, B or P returns the default Date value and leaves libelle as passed.
    ''' </summary>
    Public Function determinedatelecturevitale(typeps As String, ByRef specialite As String, ByRef datderprest As Date,
                                       ByRef datpres As String, ByRef datesaisie As String, ByRef libelle As String) As Date
        Dim retour As Date
        Dim dt As Date


        Select Case typeps
            Case "R"
                Select Case specialite
                    ' For these specialties under type R the prescription date counts as the start
                    ' of care; every other R specialty uses datesaisie as the first act date.
                    Case "18", "19", "36", "44", "45"
                        If IsDate(datpres) Then
                            dt = CDate(datpres)
                            If dt.Year > 1900 Then
                                ' The string is converted to the Date result implicitly, with the
                                ' same rules CDate applied for the year check.
                                retour = datpres
                                libelle = "Date début soins"
                            Else
                                retour = datderprest
                                libelle = "Date prestation"
                            End If
                        Else
                            retour = datderprest
                            libelle = "Date prestation"
                        End If
                    Case Else
                        If IsDate(datesaisie) Then
                            dt = CDate(datesaisie)
                            If dt.Year > 1900 Then
                                retour = datesaisie
                                libelle = "Date premier acte"
                            Else
                                retour = datderprest
                                libelle = "Date prestation"
                            End If
                        Else
                            retour = datderprest
                            libelle = "Date prestation"
                        End If
                End Select
            Case "A", "B", "P"
                ' Specialty 27 with an LPP nomenclature on the first entered prestation takes the
                ' prestation date whatever datpres holds.
                If specialite = "27" And typenomenclature(saisiefse(0).prestasaisie) = "LPP" Then
                    retour = datderprest
                    libelle = "Date prestation"
                Else
                    If IsDate(datpres) Then
                        dt = CDate(datpres)
                        If dt.Year > 1900 Then
                            retour = datpres
                            libelle = "Date prescription"
                        Else
                            retour = datderprest
                            libelle = "Date prestation"
                        End If
                    Else
                        retour = datderprest
                        libelle = "Date prestation"
                    End If
                End If
        End Select

        Return retour

    End Function
    ''' <summary>
    ''' Sets tpamo, tpcomp and DRE on Formsoin, plus facfse.ident.topcmu, by running a fixed series
    ''' of rules in order, so a later rule can override an earlier one. Only three steps can clear a
    ''' box: the INI-driven tpcomp at the start, DRE off for management mode 1, and tpcomp off under
    ''' pas_de_tiers_payant_complementaire in the ACS step. All other steps only check boxes.
    ''' </summary>
    Public Sub positionnement_tiers_payant(avecVitale As Boolean, index_beneficiaire As Short, wdref As Date, ByRef wsnapmut As DAO.Recordset,
                                           complementaire_indiquee As Boolean, pas_de_tiers_payant_complementaire As Boolean, ald As Boolean,
                                           medecin_referent As Boolean, ByRef mutuelleAnnulee As Boolean)

        '#902420

        Dim topcmu_cal As Integer
        Dim nocontrat_calcul As String
        Dim idpresta, ddvalid As String
        Dim rep As MsgBoxResult

        ' When complementary rights are open ("O") at the AMC reference date and AMO tiers payant
        ' is already checked, tpcomp takes the "tpmut" INI option, unchecked when absent, before
        ' voircompmutuelle140 runs.
        If voirdroitscomp(index_beneficiaire, VITALE.benef(index_beneficiaire).Fields(VITALE_COMPL_OUVERTURE_DROITS), ssvfse.date_de_reference_AMC) = "O" And Formsoin.tpamo.CheckState = CheckState.Checked Then
            '#909006
            Formsoin.tpcomp.CheckState = CType(GetPrivateProfileint("options", "tpmut", 0, TCECINI), CheckState)   '#258
            voircompmutuelle140()
        End If

        ' The contract number is computed at wdref, the same date used for the CMU rights test
        ' below, whereas the rule above used the AMC reference date.
        nocontrat_calcul = nocontratcomp(index_beneficiaire,
            VITALE.benef(index_beneficiaire).Fields(VITALE_COMPL_MUTUELLE), wdref)

        ' CMU rights win over a mutual. Open rights plus a CMU contract number, the blank-padded
        ' "R" number, or an alternative CMU choice not abandoned all check AMO. If tpcomp was
        ' unchecked, they also set topcmu, refresh the form and check tpcomp.
        If voirdroitscomp(index_beneficiaire, VITALE.benef(index_beneficiaire).Fields(VITALE_COMPL_OUVERTURE_DROITS), wdref) = "O" And
                    (nocontrat_calcul = NO_CONTRAT_CMU Or nocontrat_calcul = NO_CONTRAT_CMU_BIS Or
                        (nocontrat_calcul = "       R") Or
                                                           (Not cmuabandon And choixcmuautre)) Then
            'SOL_140_13 on privilégie les droits CMU à ceux de la mutuelle
            Formsoin.tpamo.Checked = True
            If Formsoin.tpcomp.CheckState = CheckState.Unchecked Then
                facfse.ident.topcmu = True
                majongpat()
                Formsoin.tpcomp.CheckState = CheckState.Checked
            End If
        End If
        ' Contract 75500017 gets full tiers payant unless an ADR is present whose complementary
        ' organism is 75500025.
        If nocontrat_calcul = "75500017" And Not (facfse.ident.avecAdr And ADR_AMC_OrganismeComplementaire = "75500025") Then
            'si IRCEC800 dans l'ADR alors on ne met pas en TPComplémentaire (Arrete du 20/07/2017 il n'est plus géré)
            Formsoin.tpamo.Checked = True
            Formsoin.tpcomp.Checked = True
        End If
        '******************************************************************************************************
        'recherche d'une mutuelle effective sur 140
        If complementaire_indiquee And Not mutuelleAnnulee Then

            ddvalid = ""
            idpresta = ""
            ' Or does not short-circuit in Visual Basic, so contratCMU140 is called even when
            ' cbvforcagecmu is already True.
            If contratCMU140(index_beneficiaire, topcmu_cal, facfse.ident.cc.modegestion, idpresta, ddvalid, wdref, "") Or cbvforcagecmu Then
                ' topcmu_cal decides the outcome. 10 or 11 check AMO only, and 30 changes nothing.
                ' 31 gives full tiers payant with topcmu only when repcomplementaireseparee is 6
                ' or management mode is 1. Any other value, 0 included, gives full tiers payant
                ' with topcmu.
                If topcmu_cal = 10 Or topcmu_cal = 11 Then Formsoin.tpamo.Checked = True
                If (topcmu_cal <> 10 And topcmu_cal <> 11) And topcmu_cal <> 30 Then
                    If topcmu_cal = 31 Then
                        If ssvfse.repcomplementaireseparee = 6 Or
                                    facfse.ident.cc.modegestion = 1 Then
                            Formsoin.tpamo.Checked = True
                            facfse.ident.topcmu = True
                            Formsoin.tpcomp.Checked = True
                        Else
                        End If
                    Else 'cette condition à priori ne sert plus à rien
                        Formsoin.tpamo.Checked = True
                        facfse.ident.topcmu = True
                        Formsoin.tpcomp.Checked = True
                    End If
                End If

                ' Runs whenever this block is entered, so the TOPCMU label and management mode on
                ' the form match the values just set.
                majongpat()
            End If
        End If
        '*****************************************************************************
        If facfse.ident.cc.modegestion = 1 Then
            ' Management mode 1 leaves DRE unchecked here; the later DRE rules act only for mode
            ' 2.
            Formsoin.DRE.Checked = False
        End If

        ' The question is asked only when cbvcontratmodifie is False, the mode is 1, there is no
        ' processing indicator, a complementary is given, tpcomp is not yet checked and
        ' estcontratcompACS returns empty. Yes checks both boxes; No leaves them as they are.
        If Not cbvcontratmodifie Then

            If facfse.ident.cc.modegestion = 1 Then
                If Trim(facfse.ident.cc.indictrt) = "" And complementaire_indiquee And
                            Formsoin.tpcomp.CheckState <> CheckState.Checked And estcontratcompACS(index_beneficiaire) = "" Then
                    rep = MsgBox("Un tiers payant sur la part complémentaire est possible." & vbLf & vbCr & "Voulez-vous faire du tiers payant sur la part complémentaire ?", MsgBoxStyle.YesNo, "Choix patient")
                    If rep = MsgBoxResult.Yes Then
                        Formsoin.tpamo.Checked = True
                        Formsoin.tpcomp.Checked = True

                    End If
                End If
            End If
        End If

        ' A referring doctor, or a complementary whose accord type is "T", gives full tiers payant
        ' only when widentct is positive.
        If medecin_referent Then
            If widentct > 0 Then
                Formsoin.tpamo.Checked = True
                Formsoin.tpcomp.Checked = True
            End If
        End If
        If complementaire_indiquee And widentct > 0 Then
            If videsinull(wsnapmut.Fields("typeaccord")) = "T" Then
                Formsoin.tpamo.Checked = True
                Formsoin.tpcomp.Checked = True
                '#1112416
                If facfse.ident.cc.modegestion = 2 Then
                    If Formsoin.DRE.CheckState = CheckState.Unchecked Then
                        Formsoin.DRE.CheckState = CType(GetPrivateProfileint("options", "avecDRE", 0, TCECINI), CheckState)  '#258
                    End If
                End If
            End If
        End If

        ' This block reads the globals benec and typps, not index_beneficiaire. For type R outside
        ' situation code "21", ACS or an ACS TPI contract checks AMO unless _Check1_1 is checked.
        ' The TPI case also clears tpcomp when pas_de_tiers_payant_complementaire is set.
        If benec > 0 Then
            If typps = "R" And situcps(situec).Fields(13) <> "21" Then
                If facfse.ident.ACS Then
                    If Not Formsoin._Check1_1.Checked Then Formsoin.tpamo.Checked = True
                End If
                If facfse.ident.ACScontratTPI <> "" Then
                    If Not Formsoin._Check1_1.Checked Then Formsoin.tpamo.Checked = True
                    If pas_de_tiers_payant_complementaire Then
                        Formsoin.tpcomp.Checked = False
                    End If
                End If
            End If
            ' ALD forces AMO tiers payant whatever the practitioner type, but only when benec is
            ' positive.
            If ald Then Formsoin.tpamo.Checked = True
        End If

        ' Final rule: in mode 2, with no prestation entered yet and tpcomp checked, DRE is
        ' checked, overriding any INI default applied above.
        If facfse.ident.cc.modegestion = 2 Then
            If saisiefse(0).prestasaisie = "" And Formsoin.tpcomp.Checked Then
                Formsoin.DRE.CheckState = CheckState.Checked
            End If
        End If

    End Sub
    ''' <summary>
    ''' Matches a NIR whose characters 1 to 7 are "2555555" and 11 to 13 are "042". Mid is 1-based,
    ''' and a shorter string yields shorter substrings, so the test is then False.
    ''' </summary>
    Public Function estNirFictif(nir As String) As Boolean

        Return Mid(nir, 1, 7) = "2555555" And Mid(nir, 11, 3) = "042"

    End Function

    ''' <summary>
    ''' Replaces assurecomp131 with a new 14-field type 101 block, discarding its previous fields.
    ''' Assure fields 0 and 1 go to 0 and 1, and fields 2 to 5 stay empty. Assure fields 2 to 8 land
    ''' four places later at 6 to 12, with field 3 trimmed into 7.
    ''' </summary>
    Public Sub conversion40_101()

        assurecomp131.Fields = New String(13) {}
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
        assurecomp131.Fields(13) = "" 'non identifié (adresse postale non transmise)

    End Sub

    ''' <summary>
    ''' Same 14-field type 101 layout, but fields 0 to 6 stay empty and assure fields 1 to 6 land
    ''' six places later at 7 to 12, with field 3 trimmed into 9.
    ''' </summary>
    Public Sub conversion4_101()

        assurecomp131.Fields = New String(13) {}
        assurecomp131.FieldsCount = 14
        assurecomp131.Type = 101

        assurecomp131.Fields(0) = "" 'non deduisible de la carte 1
        assurecomp131.Fields(1) = "" 'idem
        assurecomp131.Fields(2) = "" 'non présent dans la carte vitale 1
        assurecomp131.Fields(3) = "" 'non présent dans la carte vitale 1
        assurecomp131.Fields(4) = "" 'regime non transmis dans la carte 1
        assurecomp131.Fields(5) = "" 'centre
        assurecomp131.Fields(6) = "" 'complement AMO
        assurecomp131.Fields(7) = VITALE.assure.Fields(1)
        assurecomp131.Fields(8) = VITALE.assure.Fields(2)
        assurecomp131.Fields(9) = Trim(VITALE.assure.Fields(3))
        assurecomp131.Fields(10) = VITALE.assure.Fields(4)
        assurecomp131.Fields(11) = VITALE.assure.Fields(5)
        assurecomp131.Fields(12) = VITALE.assure.Fields(6)
        assurecomp131.Fields(13) = "" 'non identifié (adresse postale non transmise dans la carte vitale 1)
    End Sub

    Public Structure cartevitale

        Public assure As SSVBloc
        Public amofamille As SSVBloc
        Public accidenttravail As SSVBloc
        <VBFixedArray(19)> Dim benef() As SSVBloc
        <VBFixedArray(19)> Dim cbenef() As complementbeneficiaire140
        Public orgadest As String
        Public centreinfo As String

        ''' <summary>
        ''' Must be called before benef or cbenef are indexed. ReDim gives each array 20 elements, 0
        ''' to 19, which the VBFixedArray attributes alone do not allocate.
        ''' </summary>
        Public Sub Initialize()
            ReDim benef(19)
            ReDim cbenef(19)
        End Sub

    End Structure
    ''' <summary>
    ''' Holds complementary contract input with every string empty and every flag False by default;
    ''' index_beneficiaire starts at 1 and dateDeReference at the default Date value.
    ''' </summary>
    Public Class parametresComplementaireStructure

        Public dateDeReference As Date
        Public forcageTopM As Boolean = False
        Public index_beneficiaire As Integer = 1
        Public noAdherent As String = ""
        Public contrat As String = "" 'idmut.Text
        Public routage As String = "" 'routagecc.Text
        Public domaine As String = "" 'domaine.Text
        Public indicateurDeTraitement As String = "" 'indictrt.Text
        Public hote As String = ""
        Public codeSTS As String = ""
        Public noAssureAMC As String = ""
        Public numeroAMC As String = ""
        Public type As String = "" 'typestruct.Text
        Public critSec As String = ""

        Public debutValidite As String = ""
        Public finValidite As String = ""
        Public tagDonneesFiches As Boolean = False
        Public attestationPresentee As Boolean = False
        Public priseEnCharge As Boolean = False
        Public reponseDevaforableAccordAMO As Boolean = False
        Public mutuelleAnnulee As Boolean = False

    End Class

    ''' <summary>
    ''' Defaults: every string empty, ancienMedecinTraitant True and ancienIndexAmo -1.
    ''' </summary>
    Public Class parametresDifferencesADRStructure

        Public nomDeFamille As String = ""
        Public nomUsuel As String = ""
        Public prenom As String = ""
        Public qualite As String = ""
        Public ancienMedecinTraitant As Boolean = True
        Public regime As String = ""
        Public caisse As String = ""
        Public centre As String = ""
        Public codeGestion As String = ""
        Public situationParticuliere As String = ""
        Public identAncienneMut As String = ""
        Public ancienIndexAmo As Integer = -1
        Public ancienAld As String = ""
        Public ancienneSituation As String = ""
    End Class

    ''' <summary>
    ''' Each array is paired with the count declared before it. The loops in this module read
    ''' elements 1 to that count, so an array must hold at least count + 1 elements. The arrays are
    ''' declared here without a size.
    ''' </summary>
    Public Structure complementbeneficiaire140
        Public presencegroupe105 As Boolean
        Public nbperdamo As Short
        Dim perdamo() As SSVBloc
        Public nbpercc As Short
        Dim percc() As SSVBloc
        Public nbmutuelle As Short
        Dim mutuelle() As SSVBloc
        Public nbpermutuelle As Short
        Dim perdmut() As SSVBloc
        Public nbdonneescomp As Short
        Dim donneescomp() As SSVBloc
        Public nbrufcomp As Short
        Public rufcomp As SSVBloc
    End Structure

    ''' <summary>
    ''' Returns True when refdate falls outside every AMO rights period of the beneficiary, who
    ''' defaults to benec. Without group 105 and with useVitale, the answer is True at once; with
    ''' group 105 but no periods, it is False. Otherwise the result starts True, and any period with
    ''' an empty end, or with valid dates enclosing refdate inclusively, makes it False. Example: a
    ''' period 01/01/2020 to 31/12/2020 gives True for refdate 15/06/2021 and False for 31/12/2020.
    ''' </summary>
    Public Function referencehorsdroitsAMO(ByRef refdate As Date, useVitale As Boolean, Optional beneficiaire As Integer = -1) As Boolean

        Dim idx As Integer
        Dim resultat As Boolean

        If beneficiaire = -1 Then beneficiaire = benec

        If Not VITALE.cbenef(beneficiaire).presencegroupe105 And useVitale Then
            resultat = True
        Else
            resultat = False

            If VITALE.cbenef(beneficiaire).nbperdamo <> 0 Then
                resultat = True
                For idx = 1 To VITALE.cbenef(beneficiaire).nbperdamo
                    If VITALE.cbenef(beneficiaire).perdamo(idx).Fields(1) <> "" Then
                        If IsDate(cvdatejjmmaaaa(Trim(VITALE.cbenef(beneficiaire).perdamo(idx).Fields(0)))) And IsDate(cvdatejjmmaaaa(VITALE.cbenef(beneficiaire).perdamo(idx).Fields(1))) Then
                            ' DateDiff(Day, refdate, start) <= 0 means the period starts on or
                            ' before refdate; the next test requires its end on or after refdate.
                            If DateDiff(DateInterval.Day, refdate, CDate(cvdatejjmmaaaa(VITALE.cbenef(beneficiaire).perdamo(idx).Fields(0)))) <= 0 Then
                                If DateDiff(DateInterval.Day, refdate, CDate(cvdatejjmmaaaa(VITALE.cbenef(beneficiaire).perdamo(idx).Fields(1)))) >= 0 Then
                                    resultat = False
                                End If
                            End If
                        End If
                    Else
                        resultat = False
                    End If
                Next
            End If
        End If

        Return resultat

    End Function

End Module
