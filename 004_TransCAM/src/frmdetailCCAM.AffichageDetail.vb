' Fills the prestation detail form from the invoice held in Strfse.facfse: a scrolling window of
' CCAM rows, a window of NGAP rows, and the executant block. DET_ChargementDetail starts the cycle
' by resetting the NGAP window to the top, choosing the current input record from pfds.ligec,
' filling the header and working text, then calling the two scrollbar routines. The CCAM fill
' raises enChargementDetCCAM while it runs and publishes the add-row position in indexAjoutCCAM.
' The NGAP fill shares the inddetail, indaffdetail, detpremlig and nbprvis counters with the rest
' of the class. Option Compare Text makes every string "=" here case-insensitive, so "lpp" matches
' "LPP" and "r" matches "R".
Option Compare Text

#Region "Imports directives"
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports TransCAM_Library
Imports Teleservices
#End Region

Partial Friend Class frmdetailCCAM
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shows the CCAM records starting at premiereligne, one per row. Row ibcl-1 shows record
    ''' premiereligne+ibcl-1, stopping once the record index passes wmaxLignCCAM. Example:
    ''' premiereligne=5, nbLignesSaisieCCAM=8, wmaxLignCCAM=10 gives rows 0-5 for records 5-10. The
    ''' For exits with ibcl=7, so row 6 becomes the add row and row 7 is hidden. When every row gets
    ''' a record, ibcl ends at nbLignesSaisieCCAM+1 and no add row is drawn. premiereligne is not
    ''' modified here.
    ''' </summary>
    Public Sub DETCCAM_AffichageDetail(ByRef premiereligne As Integer)
        ' Afficher des lignes de détail de la facture
        Dim index As Integer = 0
        ' Declared outside the For so its value after the loop tells the While below where the
        ' unfilled rows begin.
        Dim ibcl As Integer = 0

        ' Raised for the whole fill and lowered at the end, so it reads True while the Text,
        ' ReadOnly and Visible changes below are made.
        enChargementDetCCAM = True
        ' Setting Value raises the scrollbar's ValueChanged event when it differs, and by then the
        ' loading flag is already up.
        scrollbarCCAM.Value = premiereligne

        index = premiereligne

        ' Keeps the first displayed record index in a field the rest of the class can read after
        ' this call.
        indexWork = premiereligne

        ' Récupérer les lignes CCAM
        If bCCAM = True Then
            ' Records are not checked for content; every index up to wmaxLignCCAM is displayed, so
            ' the add row only appears when the window runs past the end of the array.
            For ibcl = 1 To nbLignesSaisieCCAM
                ' Bound check is inclusive: index equal to wmaxLignCCAM is still displayed.
                If index > structures_publiques_librairie.wmaxLignCCAM Then
                    Exit For
                End If

                ' A row may have been hidden or turned into the add row by an earlier pass, so
                ' every control is made visible again before filling.
                RE(ibcl - 1).Visible = True
                SC(ibcl - 1).Visible = True
                ccam(ibcl - 1).Visible = True
                act(ibcl - 1).Visible = True
                ph(ibcl - 1).Visible = True
                dentccam(ibcl - 1).Visible = True
                mod1(ibcl - 1).Visible = True
                mod2(ibcl - 1).Visible = True
                mod3(ibcl - 1).Visible = True
                mod4(ibcl - 1).Visible = True
                just1(ibcl - 1).Visible = True
                qdccam(ibcl - 1).Visible = True
                puccam(ibcl - 1).Visible = True
                mtccam(ibcl - 1).Visible = True
                epccam(ibcl - 1).Visible = True
                epdateccam(ibcl - 1).Visible = True
                brccam(ibcl - 1).Visible = True
                tauxrccam(ibcl - 1).Visible = True
                crccam(ibcl - 1).Visible = True
                caccam(ibcl - 1).Visible = True
                PlusCCAM(ibcl - 1).Visible = True
                ' Flag 4 of wdonneeforcee marks the record's PlusCCAM button red and bold. Both
                ' branches rebuild the font so a style set at a previous scroll position does not
                ' stay on the row.
                If Strfse.facfse.wprestCCAM(index).wdonneeforcee(4) = True Then
                    PlusCCAM(ibcl - 1).ForeColor = Color.Red
                    PlusCCAM(ibcl - 1).Font = New Font(PlusCCAM(ibcl - 1).Font, FontStyle.Bold)
                Else
                    PlusCCAM(ibcl - 1).ForeColor = Color.Black
                    PlusCCAM(ibcl - 1).Font = New Font(PlusCCAM(ibcl - 1).Font, FontStyle.Regular)
                End If

                ' Unlike the other fields, this value is copied without trimming.
                RE(ibcl - 1).Text = Strfse.facfse.wprestCCAM(index).wremboursementexceptionnelCCAM
                SC(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wsupplementchargeCCAM)
                ccam(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wacteCCAM)
                act(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wactiviteCCAM)
                ph(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wphasetraitementCCAM)
                dentccam(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wdetaildent)

                ToolTip1.SetToolTip(dentccam(ibcl - 1), VB.Trim(Strfse.facfse.wprestCCAM(index).wdetaildent))

                ' Modifier slots 1 to 4 of modAMO feed the four modifier boxes in order.
                mod1(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wmodCCAM.modAMO(1))
                mod2(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wmodCCAM.modAMO(2))
                mod3(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wmodCCAM.modAMO(3))
                mod4(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wmodCCAM.modAMO(4))
                just1(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wcodjustifccam)

                qdccam(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wqualifdep)
                epccam(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wep)
                epdateccam(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wdatep)
                ' Amounts use the "0.00" pattern, so 12.5 shows as "12.50", with the current
                ' culture's decimal separator.
                puccam(ibcl - 1).Text = Strfse.facfse.wprestCCAM(index).wprixunitaire.ToString("0.00")
                mtccam(ibcl - 1).Text = Strfse.facfse.wprestCCAM(index).wmontantpaye.ToString("0.00")
                brccam(ibcl - 1).Text = Strfse.facfse.wprestCCAM(index).wbaseremb.ToString("0.00")
                tauxrccam(ibcl - 1).Text = Strfse.facfse.wprestCCAM(index).wtauxremb.ToString("0.00")
                crccam(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wregroupementCCAM)
                caccam(ibcl - 1).Text = VB.Trim(Strfse.facfse.wprestCCAM(index).wassociationCCAM)

                ' Runs only after every field of the row is filled, so it sees the row's final
                ' values.
                DETCCAM_ControleLigneSaisie(ibcl - 1, False)

                ' The tooltip is looked up from the code just written into the box, so it always
                ' matches the displayed act.
                ToolTip1.SetToolTip(ccam(ibcl - 1), interface_entree_CCAM.CCAM_RecupLibelle(True, ccam(ibcl - 1).Text))

                ' On a filled row the act code, the rate and the regrouping code are read-only;
                ' all other fields can be edited.
                RE(ibcl - 1).ReadOnly = False
                SC(ibcl - 1).ReadOnly = False
                ccam(ibcl - 1).ReadOnly = True
                act(ibcl - 1).ReadOnly = False
                ph(ibcl - 1).ReadOnly = False
                dentccam(ibcl - 1).ReadOnly = False
                mod1(ibcl - 1).ReadOnly = False
                mod2(ibcl - 1).ReadOnly = False
                mod3(ibcl - 1).ReadOnly = False
                mod4(ibcl - 1).ReadOnly = False
                just1(ibcl - 1).ReadOnly = False
                qdccam(ibcl - 1).ReadOnly = False
                puccam(ibcl - 1).ReadOnly = False
                mtccam(ibcl - 1).ReadOnly = False
                epccam(ibcl - 1).ReadOnly = False
                epdateccam(ibcl - 1).ReadOnly = False
                brccam(ibcl - 1).ReadOnly = False
                tauxrccam(ibcl - 1).ReadOnly = True
                crccam(ibcl - 1).ReadOnly = True
                caccam(ibcl - 1).ReadOnly = False

                ' Every field of a filled row is a tab stop, including the read-only ones, so
                ' keyboard navigation still passes through them.
                RE(ibcl - 1).TabStop = True
                SC(ibcl - 1).TabStop = True
                ccam(ibcl - 1).TabStop = True
                act(ibcl - 1).TabStop = True
                ph(ibcl - 1).TabStop = True
                dentccam(ibcl - 1).TabStop = True
                mod1(ibcl - 1).TabStop = True
                mod2(ibcl - 1).TabStop = True
                mod3(ibcl - 1).TabStop = True
                mod4(ibcl - 1).TabStop = True
                just1(ibcl - 1).TabStop = True
                qdccam(ibcl - 1).TabStop = True
                puccam(ibcl - 1).TabStop = True
                mtccam(ibcl - 1).TabStop = True
                epccam(ibcl - 1).TabStop = True
                epdateccam(ibcl - 1).TabStop = True
                brccam(ibcl - 1).TabStop = True
                tauxrccam(ibcl - 1).TabStop = True
                crccam(ibcl - 1).TabStop = True
                caccam(ibcl - 1).TabStop = True

                index = index + 1
            Next ibcl
            ' Makes only the first row after the data the add row; any later row is simply hidden.
            Dim ajoutDisplayed As Boolean = True
            ' -1 means no add row is on screen; it stays -1 when the window is full of records.
            indexAjoutCCAM = -1
            While ibcl <= nbLignesSaisieCCAM
                If ajoutDisplayed Then
                    ' Stored as a zero-based row number, matching the control array index.
                    indexAjoutCCAM = ibcl - 1
                    ' On the add row only the act code box is editable, reachable by Tab and
                    ' visible; every other field is locked, skipped and hidden.
                    RE(ibcl - 1).ReadOnly = True
                    SC(ibcl - 1).ReadOnly = True
                    ccam(ibcl - 1).ReadOnly = False
                    act(ibcl - 1).ReadOnly = True
                    ph(ibcl - 1).ReadOnly = True
                    dentccam(ibcl - 1).ReadOnly = True
                    mod1(ibcl - 1).ReadOnly = True
                    mod2(ibcl - 1).ReadOnly = True
                    mod3(ibcl - 1).ReadOnly = True
                    mod4(ibcl - 1).ReadOnly = True
                    just1(ibcl - 1).ReadOnly = True
                    qdccam(ibcl - 1).ReadOnly = True
                    puccam(ibcl - 1).ReadOnly = True
                    mtccam(ibcl - 1).ReadOnly = True
                    epccam(ibcl - 1).ReadOnly = True
                    epdateccam(ibcl - 1).ReadOnly = True
                    brccam(ibcl - 1).ReadOnly = True
                    tauxrccam(ibcl - 1).ReadOnly = True
                    crccam(ibcl - 1).ReadOnly = True
                    caccam(ibcl - 1).ReadOnly = True

                    RE(ibcl - 1).TabStop = False
                    SC(ibcl - 1).TabStop = False
                    ccam(ibcl - 1).TabStop = True
                    act(ibcl - 1).TabStop = False
                    ph(ibcl - 1).TabStop = False
                    dentccam(ibcl - 1).TabStop = False
                    mod1(ibcl - 1).TabStop = False
                    mod2(ibcl - 1).TabStop = False
                    mod3(ibcl - 1).TabStop = False
                    mod4(ibcl - 1).TabStop = False
                    just1(ibcl - 1).TabStop = False
                    qdccam(ibcl - 1).TabStop = False
                    puccam(ibcl - 1).TabStop = False
                    mtccam(ibcl - 1).TabStop = False
                    epccam(ibcl - 1).TabStop = False
                    epdateccam(ibcl - 1).TabStop = False
                    brccam(ibcl - 1).TabStop = False
                    tauxrccam(ibcl - 1).TabStop = False
                    crccam(ibcl - 1).TabStop = False
                    caccam(ibcl - 1).TabStop = False

                    RE(ibcl - 1).Visible = False
                    SC(ibcl - 1).Visible = False
                    ccam(ibcl - 1).Visible = True
                    act(ibcl - 1).Visible = False
                    ph(ibcl - 1).Visible = False
                    dentccam(ibcl - 1).Visible = False
                    mod1(ibcl - 1).Visible = False
                    mod2(ibcl - 1).Visible = False
                    mod3(ibcl - 1).Visible = False
                    mod4(ibcl - 1).Visible = False
                    just1(ibcl - 1).Visible = False
                    qdccam(ibcl - 1).Visible = False
                    puccam(ibcl - 1).Visible = False
                    mtccam(ibcl - 1).Visible = False
                    epccam(ibcl - 1).Visible = False
                    epdateccam(ibcl - 1).Visible = False
                    brccam(ibcl - 1).Visible = False
                    tauxrccam(ibcl - 1).Visible = False
                    crccam(ibcl - 1).Visible = False
                    caccam(ibcl - 1).Visible = False
                    PlusCCAM(ibcl - 1).Visible = False

                    ' Texts are cleared so values from the record previously shown in this row do
                    ' not remain; the act box receives the LIB_AJOUT placeholder.
                    RE(ibcl - 1).Text = " "
                    SC(ibcl - 1).Text = ""
                    ccam(ibcl - 1).Text = LIB_AJOUT
                    act(ibcl - 1).Text = ""
                    ph(ibcl - 1).Text = ""
                    dentccam(ibcl - 1).Text = ""
                    mod1(ibcl - 1).Text = ""
                    mod2(ibcl - 1).Text = ""
                    mod3(ibcl - 1).Text = ""
                    mod4(ibcl - 1).Text = ""
                    just1(ibcl - 1).Text = ""
                    qdccam(ibcl - 1).Text = ""
                    puccam(ibcl - 1).Text = ""
                    mtccam(ibcl - 1).Text = ""
                    epccam(ibcl - 1).Text = ""
                    epdateccam(ibcl - 1).Text = ""
                    brccam(ibcl - 1).Text = ""
                    tauxrccam(ibcl - 1).Text = ""
                    crccam(ibcl - 1).Text = ""
                    caccam(ibcl - 1).Text = ""

                    ToolTip1.SetToolTip(ccam(ibcl - 1), "Saisissez un acte CCAM et appuyez sur la touche TABULATION ou sélectionnez-le dans la partie 'Recherche des actes CCAM'")

                    ajoutDisplayed = False
                Else

                    ' Rows past the add row are only hidden; their texts and ReadOnly settings
                    ' keep whatever an earlier pass left.
                    RE(ibcl - 1).Visible = False
                    SC(ibcl - 1).Visible = False
                    ccam(ibcl - 1).Visible = False
                    act(ibcl - 1).Visible = False
                    ph(ibcl - 1).Visible = False
                    dentccam(ibcl - 1).Visible = False
                    mod1(ibcl - 1).Visible = False
                    mod2(ibcl - 1).Visible = False
                    mod3(ibcl - 1).Visible = False
                    mod4(ibcl - 1).Visible = False
                    just1(ibcl - 1).Visible = False
                    qdccam(ibcl - 1).Visible = False
                    puccam(ibcl - 1).Visible = False
                    mtccam(ibcl - 1).Visible = False
                    epccam(ibcl - 1).Visible = False
                    epdateccam(ibcl - 1).Visible = False
                    brccam(ibcl - 1).Visible = False
                    tauxrccam(ibcl - 1).Visible = False
                    crccam(ibcl - 1).Visible = False
                    caccam(ibcl - 1).Visible = False
                    PlusCCAM(ibcl - 1).Visible = False

                End If
                ibcl = ibcl + 1
            End While
        End If

        ' Lowered only on normal exit; an exception during the fill would leave it True.
        enChargementDetCCAM = False
    End Sub


    ''' <summary>
    ''' Fills the executant block only when the input executant has a non-empty identifier;
    ''' otherwise the form is left untouched. The billing identifier is numident followed by
    ''' cleident, and the same values are copied into FrmDetailsExecutant.
    ''' </summary>
    Public Sub DET_AffichageExecutant()
        'alim par manuel ou carte vitale *********************************************
        Dim identificationTD As Strfse.executant = Interface_entree_librairie.getExecutantSaisie()

        'Si la feuille de soins a été initialisée via un flux manuel ou lecture de la carte vitale, on alimente le bloc
        If Not identificationTD.numident = "" Then
            'Identifiant de facturation
            Text1.Text = identificationTD.numident + identificationTD.cleident
            'Alimentation de la popup "détail de l'exécutant"
            FrmDetailsExecutant.identifiantFacturation = Text1.Text
            'Spécialité
            FrmDetailsExecutant.specialite = identificationTD.specia
            'Zone tarifaire
            FrmDetailsExecutant.zoneTarifaire = identificationTD.zonetarif
            'Condition d'exercice
            FrmDetailsExecutant.conditionExercice = identificationTD.condexer
            'Code convention
            FrmDetailsExecutant.codeConvention = identificationTD.codeconv

            ' Qualif 72 situation professionnelle
            Dim i As Integer = 0
            ' Finds the combo entry whose item data, padded to eight digits, equals numident; for
            ' example item data 1234 compares as "00001234". The first match wins, and with no
            ' match the combo text is not changed.
            For i = 0 To (Combo1.Items.Count - 1)

                ' numident must be stored with its leading zeros for this comparison to find the
                ' entry.
                If VB6.GetItemData(Combo1, i).ToString("00000000") = identificationTD.numident Then
                    Combo1.Text = Combo1.GetItemText(Combo1.Items(i))
                    FrmDetailsExecutant.ExecutantCb.Text = Combo1.Text
                    Exit For
                End If
            Next

        End If
        'fin alim par manuel ou carte vitale **************************************
    End Sub

#Region "Procedures existantes"
    ''' <summary>
    ''' Shows NGAP rows 0 to nbprvis, where row inddetail holds record inddetail+detpremlig+1.
    ''' Example: detpremlig=0, nbprvis=10, wmaxlign=5 gives rows 0-4 for records 1-5. The loop exits
    ''' at inddetail=5 and rows 5-10 are hidden. Each record's wnoprestfac points to its prestation
    ''' in facfse.prest, which holds the code, coefficient, quantity, base and rate.
    ''' </summary>
    Public Sub NGAP_AffichageDetail()
        ' pr is the prestation code; ina is filled from the count text.
        Dim pr As String
        Dim ina As String

        'Affichage dans l'artéfacte
        If bNGAP = True Then

            ' inddetail and indaffdetail are class-level counters, so their values after this
            ' method are visible to the rest of the form.
            inddetail = 0
            While inddetail <= nbprvis
                indaffdetail = inddetail + detpremlig + 1
                ' Inclusive bound: record wmaxlign is still displayed.
                If indaffdetail > structures_publiques_librairie.wmaxlign Then
                    Exit While
                End If

                nomenc(inddetail).Visible = True
                montant(inddetail).Visible = True
                baseremb(inddetail).Visible = True
                tauxremb(inddetail).Visible = True
                ' The reimbursement base is editable only for prestations whose nomenclature is
                ' LPP; all others lock it.
                If interface_entree_tarifs.typenomenclature_lib(Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).presta_Renamed) = "LPP" Then
                    baseremb(inddetail).ReadOnly = False
                Else
                    baseremb(inddetail).ReadOnly = True
                End If
                PlusNGAP(inddetail).Visible = True
                ' The bold style is cleared on every pass.
                PlusNGAP(inddetail).Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(PlusNGAP(inddetail).Font, False)
                just(inddetail).Visible = True
                ' The rmo checkbox is hidden on every displayed row, although its TabIndex,
                ' position and check state are still set below.
                rmo(inddetail).Visible = False
                pr = Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).presta_Renamed
                ' For the "ID" functional group the complement is hidden. The count box is also
                ' hidden for the KILOM and FORFAIT detail groups. Any other group shows
                ' complement, qualifier and count.
                If interface_entree_tarifs.groupefonctionnelgeneral_lib(pr) = "ID" Then
                    comp(inddetail).Visible = False
                    qd(inddetail).Visible = True
                    'Denombrement actif uniquement si la  nomenclature différent de indémnitéspec
                    If interface_entree_tarifs.groupefonctionneldetail_lib(pr) = "KILOM" Or interface_entree_tarifs.groupefonctionneldetail_lib(pr) = "FORFAIT" Then
                        denombrement(inddetail).Visible = False
                    Else
                        denombrement(inddetail).Visible = True
                    End If
                Else
                    comp(inddetail).Visible = True
                    qd(inddetail).Visible = True
                    denombrement(inddetail).Visible = True
                End If
                coefficient(inddetail).Visible = True
                quantite(inddetail).Visible = True
                ep(inddetail).Visible = True
                epdate(inddetail).Visible = True
                presta(inddetail).Visible = True

                ' TabIndex is field offset plus row times 10, so row 2's nomenclature box gets 23.
                ' Tab then runs across a row before moving down, and offsets 8 and 9 stay unused
                ' in each block.
                rmo(inddetail).TabIndex = 0 + inddetail * 10
                comp(inddetail).TabIndex = 1 + inddetail * 10
                qd(inddetail).TabIndex = 2 + inddetail * 10
                nomenc(inddetail).TabIndex = 3 + inddetail * 10
                just(inddetail).TabIndex = 4 + inddetail * 10
                montant(inddetail).TabIndex = 5 + inddetail * 10
                ep(inddetail).TabIndex = 6 + inddetail * 10
                epdate(inddetail).TabIndex = 7 + inddetail * 10

                ' Modification du 22/04/2016 (demande externe du 25/02/2016)
                rmo(inddetail).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(tauxremb(inddetail).Top) + 100))

                ' 19=Forfait dentaire / 36=Forfait complexe / 18=Radio / 1=Semelles à la mesure / 45=actes gyneco
                If situcps(situec).Fields(13) = 19 Or situcps(situec).Fields(13) = 36 Or situcps(situec).Fields(13) = 18 Or situcps(situec).Fields(13) = 1 Or situcps(situec).Fields(13) = 45 Then
                    ' The branch depends only on situcps(situec).Fields(13), not on the row, so
                    ' every row takes the same one. Codes 19, 36, 18, 1 and 45 make the column a
                    ' two-character tooth field. 37 is a free-length detail field, since MaxLength
                    ' 0 removes the cap. 27 is a seven-character LPP code. Any other code locks
                    ' the box and leaves its text as it was.
                    _Label1_1.Text = "Dent"

                    ' The same wdetaildent field backs the tooth, detail and LPP code variants.
                    nomenc(inddetail).Text = VB.Trim(Strfse.facfse.wprest(indaffdetail).wdetaildent)
                    nomenc(inddetail).ReadOnly = False
                    nomenc(inddetail).MaxLength = 2
                ElseIf situcps(situec).Fields(13) = 37 Then
                    _Label1_1.Text = "Détail"
                    nomenc(inddetail).Text = VB.Trim(Strfse.facfse.wprest(indaffdetail).wdetaildent)
                    nomenc(inddetail).ReadOnly = False
                    nomenc(inddetail).MaxLength = 0
                ElseIf situcps(situec).Fields(13) = 27 Then

                    _Label1_1.Text = "Code LPP"
                    nomenc(inddetail).ReadOnly = False

                    nomenc(inddetail).MaxLength = 7
                    nomenc(inddetail).Text = VB.Trim(Strfse.facfse.wprest(indaffdetail).wdetaildent)

                Else
                    _Label1_1.Text = "Détail"
                    nomenc(inddetail).ReadOnly = True
                End If

                ' Paid amount comes from the input record (wprest), while base, rate, coefficient
                ' and quantity come from the linked prestation (prest).
                montant(inddetail).Text = Strfse.facfse.wprest(indaffdetail).wmontantpaye.ToString("0.00")
                baseremb(inddetail).Text = Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).baseremb.ToString("0.00")
                tauxremb(inddetail).Text = Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).tauxremb.ToString("0.00")
                ' Str puts a leading space before non-negative numbers, so a coefficient of 2
                ' displays as " 2".
                coefficient(inddetail).Text = Str(Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).coefficient)
                quantite(inddetail).Text = Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).quantite
                presta(inddetail).Text = Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).presta_Renamed
                comp(inddetail).Text = VB.Trim(Strfse.facfse.wprest(indaffdetail).wcomplementp)
                qd(inddetail).Text = VB.Trim(Strfse.facfse.wprest(indaffdetail).wqualifdep)
                epdate(inddetail).Text = VB.Trim(Strfse.facfse.wprest(indaffdetail).wdatep)
                ep(inddetail).Text = VB.Trim(Strfse.facfse.wprest(indaffdetail).wep)
                ina = VB.Trim(Strfse.facfse.wprest(indaffdetail).wdenombrement)
                denombrement(inddetail).Text = VB.Trim(Strfse.facfse.wprest(indaffdetail).wdenombrement)
                ' Justification code 999 is displayed as "R"; any other value is shown as its
                ' number.
                If Strfse.facfse.wprest(indaffdetail).wcodjustif = 999 Then
                    just(inddetail).Text = "R"
                Else
                    just(inddetail).Text = Strfse.facfse.wprest(indaffdetail).wcodjustif
                End If

                ' Only "R" (any case) checks the box; any other value unchecks it.
                If Strfse.facfse.wprest(indaffdetail).wrmo = "R" Then
                    rmo(inddetail).CheckState = CheckState.Checked
                Else
                    rmo(inddetail).CheckState = CheckState.Unchecked
                End If
                'Annexe Médicale
                If Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).presta_Renamed = "Z" Or Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).presta_Renamed = "ZN" Or Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).presta_Renamed = "FTN" Or Strfse.facfse.prest(Strfse.facfse.wprest(indaffdetail).wnoprestfac).presta_Renamed = "FTR" Then

                    ' For prestations Z, ZN, FTN and FTR the device label and combo are shown. The
                    ' combo is loaded only while empty, and a lone entry is selected
                    ' automatically. Nothing in this method hides them again for other
                    ' prestations.
                    Label2.Visible = True
                    radionbis.Visible = True

                    If radionbis.Items.Count = 0 Then
                        chargercomboappdet()
                    End If

                    If radionbis.Items.Count = 1 Then
                        radionbis.SelectedIndex = 0
                    End If
                End If
                ' inddetail advances by row; indaffdetail is recomputed from it at the top of the
                ' next pass.
                inddetail = inddetail + 1
            End While
            ' Hiding starts at the first row the loop did not fill. When the loop filled every
            ' row, inddetail is already nbprvis+1 and nothing is hidden.
            indaffdetail = inddetail
            While indaffdetail <= nbprvis
                ep(indaffdetail).Visible = False
                epdate(indaffdetail).Visible = False
                nomenc(indaffdetail).Visible = False
                montant(indaffdetail).Visible = False
                baseremb(indaffdetail).Visible = False
                tauxremb(indaffdetail).Visible = False
                PlusNGAP(indaffdetail).Visible = False
                rmo(indaffdetail).Visible = False
                coefficient(indaffdetail).Visible = False
                quantite(indaffdetail).Visible = False
                qd(indaffdetail).Visible = False
                presta(indaffdetail).Visible = False
                comp(indaffdetail).Visible = False
                just(indaffdetail).Visible = False
                denombrement(indaffdetail).Visible = False

                indaffdetail = indaffdetail + 1
            End While
        End If
        ' The resize handler is called directly, even when bNGAP is False, so the layout is
        ' recomputed after the visibility changes above.
        frmdetailCCAM_Resize(Me, New System.EventArgs())
    End Sub


    ''' <summary>
    ''' Reloads the device combo from Interface_entree_librairie.getListeAppareils, adding the items
    ''' in the order returned. ChaineAppareil is passed in empty; if it is non-empty after the call,
    ''' it becomes the combo text.
    ''' </summary>
    Public Sub chargercomboappdet()
        Dim index As Integer
        Dim ChaineAppareil As String

        radionbis.Items.Clear()
        ChaineAppareil = ""
        Dim listeAppareils As List(Of String) = Interface_entree_librairie.getListeAppareils(ChaineAppareil)
        For index = 0 To listeAppareils.Count - 1
            radionbis.Items.Add(listeAppareils(index))
        Next index

        If ChaineAppareil.Length > 0 Then

            radionbis.Text = ChaineAppareil
        End If
    End Sub

    ''' <summary>
    ''' Resets the NGAP window to its first line with nbprvis=10, meaning 11 rows (0 to 10), and
    ''' selects the input record pfds.ligec through the shared indc. It then fills date, input text
    ''' and title, runs the working-text loader and sets up both scrollbars.
    ''' </summary>
    Public Sub DET_ChargementDetail()
        detpremlig = 0
        detligec = 0
        nbprvis = 10

        ' indc is a shared library field, so every later read of Strfse.saisiefse(indc) refers to
        ' this same input record.
        structures_publiques_librairie.indc = pfds.ligec

        datprest(0).Text = Strfse.saisiefse(structures_publiques_librairie.indc).datesaisie
        Me.saisie(0).Text = Strfse.saisiefse(structures_publiques_librairie.indc).prestasaisie
        ToolTip1.SetToolTip(Me.saisie(0), Strfse.saisiefse(structures_publiques_librairie.indc).prestasaisie)
        ' CDate parses the date box text; text it cannot parse raises an exception before the rest
        ' of the loading runs.
        Me.Text = "Détail de la saisie des prestations du " & CDate(Me.datprest(0).Text).ToString("dd MMMM yyyy")

        ' The text is written back into selCCAM after the call, so any change the loader makes to
        ' strACTravail appears in the box.
        Dim strACTravail = selCCAM.Text
        ' -1 for both bounds means no error range is passed.
        Dim isErr As Short = -1
        Dim fsErr As Short = -1

        ' When errors are recorded, only the first one's start and end positions are passed on.
        If structures_publiques_librairie.SP_NposErr > 0 Then
            isErr = structures_publiques_librairie.SP_TposErr(0).posDeb
            fsErr = structures_publiques_librairie.SP_TposErr(0).posFin
        End If

        interface_entree_vitale.DET_ChargementTravail(strACTravail, isErr, fsErr)

        selCCAM.Text = strACTravail

        ' Both scrollbars are set up only after the input record and working text are loaded.
        NGAP_AfficherScrollbar()
        DETCCAM_AfficherScrollbar()

        ' Command3 is shown when the shared indaffdetail is 2 or more at this point, and hidden
        ' for 1 or less.
        If indaffdetail > 1 Then
            Command3.Visible = True
        Else
            Command3.Visible = False
        End If

    End Sub
#End Region
End Class
