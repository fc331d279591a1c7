' Lays out and fills the act-entry window. Stacked frames are sized to the form, pick lists are
' built, and the repeated CCAM entry rows, held in about twenty parallel control arrays, are grown
' or shrunk. DET_AfficherFrames picks the visible frames from the bExecutant, bNGAP and bCCAM
' flags and sets their heights. DET_AfficherChampsSaisie then reads those heights to count how
' many rows fit and passes that count to DETCCAM_GenererChampsSaisie. The form-level counters
' nbLignesSaisieCCAM (rows shown) and nbMaxLignesSaisieCCAM (highest row count loaded) carry row
' state between calls. Positions are converted between pixels and twips through ImprimanteUtil,
' and most layout arithmetic is done in twips.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports Teleservices


Partial Friend Class frmdetailCCAM
	Inherits System.Windows.Forms.Form
    ''''''''''''''''''''''''''''''''''''''''''
    '' PROCEDURE DETCCAM_GenererChampsSaisie
    ''
    '' Masque les lignes de saisie CCAM en trop,
    '' charge les lignes manquantes en les plaçant
    '' sous la ligne précédente, puis affiche
    '' le nombre de lignes demandé
    '''''''''''''''''''''''''''''''''''''''''''
    Public Sub DETCCAM_GenererChampsSaisie(ByRef nbChampsCCAM As Integer)
        ' If the requested count equals the rows already shown, nothing is hidden, loaded or
        ' re-shown. A count of zero passes on and hides every shown row.
        If nbChampsCCAM = nbLignesSaisieCCAM Then Exit Sub
        Dim c As Integer

        ' On masque les lignes qui ne sont plus nécessaires
        If nbChampsCCAM < nbLignesSaisieCCAM Then
            ' Rows from the new count up to the old count are hidden, not unloaded, so
            ' nbMaxLignesSaisieCCAM still covers them. Example: going from 5 rows to 3 hides
            ' indexes 3 and 4.
            For c = nbChampsCCAM To nbLignesSaisieCCAM - 1
                ' Every control array is indexed by the same row number, so each array must be
                ' hidden, loaded, placed and shown together to keep a row whole.
                RE(c).Visible = False
                SC(c).Visible = False
                ccam(c).Visible = False
                act(c).Visible = False
                ph(c).Visible = False
                dentccam(c).Visible = False
                mod1(c).Visible = False
                mod2(c).Visible = False
                mod3(c).Visible = False
                mod4(c).Visible = False
                just1(c).Visible = False
                qdccam(c).Visible = False
                puccam(c).Visible = False
                mtccam(c).Visible = False
                epccam(c).Visible = False
                epdateccam(c).Visible = False
                brccam(c).Visible = False
                tauxrccam(c).Visible = False
                crccam(c).Visible = False
                caccam(c).Visible = False
                PlusCCAM(c).Visible = False
            Next
        End If

        ' On charge les lignes qui n'existent pas encore
        If nbChampsCCAM > nbMaxLignesSaisieCCAM Then
            ' Whenever rows above the loaded maximum are needed, rmo(0) is first aligned
            ' vertically with presta(0).
            rmo(0).Top = presta(0).Top
            ' Only indexes at or above the previous maximum are created, because lower indexes
            ' were loaded by an earlier call. Example: maximum 5, request 8 loads indexes 5, 6 and
            ' 7.
            For c = nbMaxLignesSaisieCCAM To nbChampsCCAM - 1
                ' Loading is skipped once RE already holds the requested number of elements, so an
                ' index that already exists is not loaded a second time.
                If RE.Count() < nbChampsCCAM Then
                    RE.Load(c)
                    SC.Load(c)
                    ccam.Load(c)
                    act.Load(c)
                    ph.Load(c)
                    dentccam.Load(c)
                    mod1.Load(c)
                    mod2.Load(c)
                    mod3.Load(c)
                    mod4.Load(c)
                    just1.Load(c)
                    qdccam.Load(c)
                    puccam.Load(c)
                    mtccam.Load(c)
                    epccam.Load(c)
                    epdateccam.Load(c)
                    brccam.Load(c)
                    tauxrccam.Load(c)
                    crccam.Load(c)
                    caccam.Load(c)
                    PlusCCAM.Load(c)

                    ' New elements take their horizontal position from row 0, so each column stays
                    ' aligned under the first row.
                    RE(c).Left = RE(0).Left
                    SC(c).Left = SC(0).Left
                    ccam(c).Left = ccam(0).Left
                    act(c).Left = act(0).Left
                    ph(c).Left = ph(0).Left
                    dentccam(c).Left = dentccam(0).Left
                    mod1(c).Left = mod1(0).Left
                    mod2(c).Left = mod2(0).Left
                    mod3(c).Left = mod3(0).Left
                    mod4(c).Left = mod4(0).Left
                    just1(c).Left = just1(0).Left
                    qdccam(c).Left = qdccam(0).Left
                    puccam(c).Left = puccam(0).Left
                    mtccam(c).Left = mtccam(0).Left
                    epccam(c).Left = epccam(0).Left
                    epdateccam(c).Left = epdateccam(0).Left
                    brccam(c).Left = brccam(0).Left
                    tauxrccam(c).Left = tauxrccam(0).Left
                    crccam(c).Left = crccam(0).Left
                    caccam(c).Left = caccam(0).Left
                    PlusCCAM(c).Left = PlusCCAM(0).Left

                    ' Chaque nouvelle ligne se place sous la précédente
                    RE(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(RE(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(RE(c - 1).Height) - 20)
                    SC(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(SC(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(SC(c - 1).Height) - 20)
                    ccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(ccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(ccam(c - 1).Height) - 20)
                    act(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(act(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(act(c - 1).Height) - 20)
                    ph(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(ph(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(ph(c - 1).Height) - 20)
                    dentccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(dentccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(dentccam(c - 1).Height) - 20)
                    mod1(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(mod1(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(mod1(c - 1).Height) - 20)
                    mod2(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(mod2(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(mod2(c - 1).Height) - 20)
                    mod3(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(mod3(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(mod3(c - 1).Height) - 20)
                    mod4(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(mod4(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(mod4(c - 1).Height) - 20)
                    just1(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(just1(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(just1(c - 1).Height) - 20)
                    qdccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(qdccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(qdccam(c - 1).Height) - 20)
                    puccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(puccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(puccam(c - 1).Height) - 20)
                    mtccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(mtccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(mtccam(c - 1).Height) - 20)
                    epccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(epccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(epccam(c - 1).Height) - 20)
                    epdateccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(epdateccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(epdateccam(c - 1).Height) - 20)
                    brccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(brccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(brccam(c - 1).Height) - 20)
                    tauxrccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(tauxrccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(tauxrccam(c - 1).Height) - 20)
                    crccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(crccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(crccam(c - 1).Height) - 20)
                    caccam(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(caccam(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(caccam(c - 1).Height) - 20)
                    PlusCCAM(c).Top = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(PlusCCAM(c - 1).Top) + ImprimanteUtil._PixelsToTwipsY(PlusCCAM(c - 1).Height) - 20)
                End If
            Next
        End If

        ' Records the shown count, and raises the loaded maximum only when it grows. After a
        ' shrink the maximum keeps its old value, and the hidden rows remain loaded for reuse.
        nbLignesSaisieCCAM = nbChampsCCAM
        If nbLignesSaisieCCAM > nbMaxLignesSaisieCCAM Then nbMaxLignesSaisieCCAM = nbLignesSaisieCCAM

        ' On affiche les lignes demandées
        For c = 0 To nbLignesSaisieCCAM - 1
            ' Shows every row from 0 to the new count minus 1, including rows that were already
            ' visible, so newly loaded rows appear as well.
            RE(c).Visible = True
            SC(c).Visible = True
            ccam(c).Visible = True
            act(c).Visible = True
            ph(c).Visible = True
            dentccam(c).Visible = True
            mod1(c).Visible = True
            mod2(c).Visible = True
            mod3(c).Visible = True
            mod4(c).Visible = True
            just1(c).Visible = True
            qdccam(c).Visible = True
            puccam(c).Visible = True
            mtccam(c).Visible = True
            epccam(c).Visible = True
            epdateccam(c).Visible = True
            brccam(c).Visible = True
            tauxrccam(c).Visible = True
            crccam(c).Visible = True
            caccam(c).Visible = True
            PlusCCAM(c).Visible = True
        Next
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''
    '' PROCEDURE DET_AfficherFrames
    ''
    '' Réajuste la mise en forme pour afficher
    '' les potentiels frames a l'utilisateur
    '' Cette procedure a grandement évolué pour la
    '' version saisie des frais du praticien.
    '' Utilité des Left = 50 : Rustine pour que l'utilisateur
    '' ne soit pas emmerdé d'avoir décalé les frames sur la droite
    '''''''''''''''''''''''''''''''''''''''''''
    Public Sub DET_AfficherFrames()
        ' On replace tous les frames sur le bord gauche
        ' On redimmensionne aussi tous les frames pour qu'ils fasse la largeur de la fenetre
        Frameexecutant.Left = ImprimanteUtil._TwipsToPixelsX(50)
        ' Every frame is moved to 50 twips from the left edge and sized 200 twips narrower than
        ' the form. The widths are overridden later in this method using the client area.
        FrameRechCCAM.Left = ImprimanteUtil._TwipsToPixelsX(50)
        FrameNGAP.Left = ImprimanteUtil._TwipsToPixelsX(50)
        FrameCCAM.Left = ImprimanteUtil._TwipsToPixelsX(50)
        FrameInfos.Left = ImprimanteUtil._TwipsToPixelsX(50)

        Frameexecutant.Width = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(Width) - 200)
        FrameRechCCAM.Width = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(Width) - 200)
        FrameNGAP.Width = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(Width) - 200)
        FrameCCAM.Width = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(Width) - 200)
        FrameInfos.Width = ImprimanteUtil._TwipsToPixelsX(ImprimanteUtil._PixelsToTwipsX(Width) - 200)


        ' The executant frame has a fixed height of 665 twips. The branches below add these 665
        ' twips back to the shared height when that frame is not shown.
        Frameexecutant.Height = ImprimanteUtil._TwipsToPixelsY(665)
        ' on replace tous les cadres sur la gauche
        Dim top As Integer
        Dim HauteurRestante As Integer
        Dim HeightAvail As String
        HeightAvail = "10 Kg"
        ' top accumulates, in twips, the bottom of the last frame placed, and each following frame
        ' is stacked at that value.
        top = 0

        ' Ajout du 11/12/2006 : Calcul le seuil qui contiendra les trois cadres
        HauteurRestante = ImprimanteUtil._PixelsToTwipsY(Height) - 6500

        ' On prépare les frame infos pour avoir la hauteur max dans le cas de l'affichage du Nbis
        'Ajout du 10/04/07
        DET_PreparerFrameInfos()
        ' The spare height is the form height minus 6500 twips, minus the info frame's height, and
        ' it is split among the visible frames. Example: form 9000 twips and info frame 1000 twips
        ' leave 1500 twips.
        HauteurRestante = HauteurRestante - ImprimanteUtil._PixelsToTwipsY(FrameInfos.Height)
        'Variables de test de présence des fenetres de Saisie
        If bExecutant And bNGAP And bCCAM Then
            ' With all three entry frames shown, each gets a third of the spare height on top of
            ' its base height. Example: 1500 spare gives the search frame 1770+500=2270, the NGAP
            ' and CCAM frames 1582+500=2082 each, and the search list 2270-800=1470.
            FrameRechCCAM.Height = ImprimanteUtil._TwipsToPixelsY(1770 + ((HauteurRestante) / 3))
            CType(Listrech, System.Windows.Forms.Control).Height = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(FrameRechCCAM.Height) - 800)
            FrameNGAP.Height = ImprimanteUtil._TwipsToPixelsY(1582 + ((HauteurRestante) / 3))
            FrameCCAM.Height = ImprimanteUtil._TwipsToPixelsY(1582 + ((HauteurRestante) / 3))
            Frameexecutant.Top = 0
            ' Frames are stacked top to bottom in this order: executant, CCAM search, NGAP, CCAM.
            top = top + ImprimanteUtil._PixelsToTwipsY(Frameexecutant.Height)
            FrameRechCCAM.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameRechCCAM.Height)
            FrameNGAP.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Height)
            FrameCCAM.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameCCAM.Height)
            Frameexecutant.Visible = True
            FrameCCAM.Visible = True
            FrameRechCCAM.Visible = True
            FrameNGAP.Visible = True

        ElseIf bNGAP And bCCAM Then
            ' Without the executant frame, its 665 twips join the spare height before it is split
            ' in thirds, and the search frame moves to the top.
            HauteurRestante = HauteurRestante + 665
            FrameRechCCAM.Height = ImprimanteUtil._TwipsToPixelsY(1770 + ((HauteurRestante) / 3))
            CType(Listrech, System.Windows.Forms.Control).Height = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(FrameRechCCAM.Height) - 800)
            FrameNGAP.Height = ImprimanteUtil._TwipsToPixelsY(1582 + ((HauteurRestante) / 3))
            FrameCCAM.Height = ImprimanteUtil._TwipsToPixelsY(1582 + ((HauteurRestante) / 3))
            FrameRechCCAM.Top = 0
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameRechCCAM.Height)
            FrameNGAP.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Height)
            FrameCCAM.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameCCAM.Height)
            Frameexecutant.Visible = False
            FrameCCAM.Visible = True
            FrameRechCCAM.Visible = True
            FrameNGAP.Visible = True
        ElseIf bExecutant And bNGAP Then
            ' With no CCAM frames, both of their base heights (1770 and 1582) join the spare
            ' height, and NGAP takes all of it, stacked under the executant frame.
            HauteurRestante = HauteurRestante + 1770
            HauteurRestante = HauteurRestante + 1582
            FrameNGAP.Height = ImprimanteUtil._TwipsToPixelsY(1582 + ((HauteurRestante) / 1))
            Frameexecutant.Top = 0
            top = top + ImprimanteUtil._PixelsToTwipsY(Frameexecutant.Height)
            FrameNGAP.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Height)
            Frameexecutant.Visible = True
            FrameCCAM.Visible = False
            FrameRechCCAM.Visible = False
            FrameNGAP.Visible = True
        ElseIf bExecutant And bCCAM Then
            ' Without NGAP, its 1582 twips join the spare height, which is split in halves between
            ' the search and CCAM frames.
            HauteurRestante = HauteurRestante + 1582
            FrameRechCCAM.Height = ImprimanteUtil._TwipsToPixelsY(1770 + ((HauteurRestante) / 2))
            CType(Listrech, System.Windows.Forms.Control).Height = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(FrameRechCCAM.Height) - 800)
            FrameCCAM.Height = ImprimanteUtil._TwipsToPixelsY(1582 + ((HauteurRestante) / 2))
            Frameexecutant.Top = 0
            top = top + ImprimanteUtil._PixelsToTwipsY(Frameexecutant.Height)
            FrameRechCCAM.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameRechCCAM.Height)
            FrameCCAM.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameCCAM.Height)
            Frameexecutant.Visible = True
            FrameCCAM.Visible = True
            FrameRechCCAM.Visible = True
            FrameNGAP.Visible = False
        ElseIf bNGAP Then
            ' With NGAP alone, the base heights of the executant frame and both CCAM frames are
            ' added, and NGAP fills the whole spare height from the top.
            HauteurRestante = HauteurRestante + 665
            HauteurRestante = HauteurRestante + 1770
            HauteurRestante = HauteurRestante + 1582
            FrameNGAP.Height = ImprimanteUtil._TwipsToPixelsY(1582 + ((HauteurRestante) / 1))
            FrameNGAP.Top = 0
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Height)
            Frameexecutant.Visible = False
            FrameCCAM.Visible = False
            FrameRechCCAM.Visible = False
            FrameNGAP.Visible = True
        ElseIf bCCAM Then
            ' With CCAM alone, the executant and NGAP base heights are added, and the result is
            ' halved between the search and CCAM frames, which start at the top. If only
            ' bExecutant is set, or no flag is set, no branch runs and the frames keep their
            ' earlier size and visibility.
            HauteurRestante = HauteurRestante + 665
            HauteurRestante = HauteurRestante + 1582
            FrameRechCCAM.Height = ImprimanteUtil._TwipsToPixelsY(1770 + ((HauteurRestante) / 2))
            CType(Listrech, System.Windows.Forms.Control).Height = ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY(FrameRechCCAM.Height) - 800)
            FrameCCAM.Height = ImprimanteUtil._TwipsToPixelsY(1582 + ((HauteurRestante) / 2))
            FrameRechCCAM.Top = 0
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameRechCCAM.Height)
            FrameCCAM.Top = ImprimanteUtil._TwipsToPixelsY(top)
            top = top + ImprimanteUtil._PixelsToTwipsY(FrameCCAM.Height)
            Frameexecutant.Visible = False
            FrameCCAM.Visible = True
            FrameRechCCAM.Visible = True
            FrameNGAP.Visible = False
        End If
        FrameInfos.Visible = True
        ' The info frame is pinned 30 pixels above the bottom of the client area. All frames are
        ' then resized to the client width minus 6 pixels, which replaces the twips-based widths
        ' set above.
        FrameInfos.Top = Me.ClientSize.Height - (FrameInfos.Height + 30)
        FrameCCAM.Width = Me.ClientSize.Width - 6
        FrameNGAP.Width = Me.ClientSize.Width - 6
        Frameexecutant.Width = Me.ClientSize.Width - 6
        FrameInfos.Width = Me.ClientSize.Width - 6
        FrameRechCCAM.Width = Me.ClientSize.Width - 6
        ' The CCAM frame is stretched down to one pixel above the info frame. This absorbs
        ' whatever the split left over, and it is applied whatever the branch.
        FrameCCAM.Height = FrameInfos.Top - (FrameCCAM.Top + 1)
        top = top + ImprimanteUtil._PixelsToTwipsY(FrameInfos.Height)

        ' replacement des boutons de validation
        Command1.Top = Me.ClientSize.Height - 27
        ' All validation buttons share a baseline 27 pixels above the bottom of the client area.
        Command2.Top = Me.ClientSize.Height - 27
        Command3.Top = Me.ClientSize.Height - 27
        Command6.Top = Me.ClientSize.Height - 27

        ' Fin de l'ajout du 11/12/2006

    End Sub
    '''''''''''''''''''''''''''''''''
    ' PROCEDURE DET_PreparerFrameInfos
    '
    ' Rôle : Permet de préparer l'affichage des décomptes CS / CNS en relation
    ' avec le comportement de la fenetre pour le champ "SansNbis"
    '''''''''''''''''''''''''''''''''
    Public Sub DET_PreparerFrameInfos()

    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''
    '' PROCEDURE DET_ChargementInitial
    ''
    '' On recupere la liste des praticiens
    '' et on les charge dans les listes déroulantes
    '' Cette procédure charge également les listes
    '' de natures de prescription et de prestation
    ''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub DET_ChargementInitial()
        ' Création de la liste déroulante des praticiens
        Dim rs As DAO.Recordset
        ' Both lists receive choices from
        ' TransCAM_Library.Interface_entree_librairie.getListeChoixNgap, chosen by
        ' typeChoixDetailsNGAP.
        Dim ListeLettresCles As System.Collections.Generic.List(Of TransCAM_Library.structures_publiques_fse.choixDetail)
        Dim ListeCouvertureCS As System.Collections.Generic.List(Of TransCAM_Library.structures_publiques_fse.choixDetail)

        '-----------------------------------------------------------------
        '' Saisie des praticiens
        If bExecutant Then
            ' Executants are read once, sorted by name, and added to both this form's Combo1 and
            ' FrmDetailsExecutant's combo, so the two lists hold the same items in the same order.
            ' Each item carries the ident field as its data.
            Combo1.Items.Clear()
            FrmDetailsExecutant.ExecutantCb.Items.Clear()
            rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("select * from executants order by nomexecutant", DAO.RecordsetTypeEnum.dbOpenSnapshot, structures_publiques_generales.dbOptions)

            ' EOF and BOF both true means an empty recordset; both combos are then left cleared.
            If rs.EOF And rs.BOF Then
            Else
                Do Until rs.EOF
                    Combo1.Items.Add(New Compatibility.VB6.ListBoxItem(Teleservices.fonctionsCommunes.videsinull(rs.Fields("nomexecutant")), CInt(rs.Fields("ident").Value)))
                    FrmDetailsExecutant.ExecutantCb.Items.Add(New Compatibility.VB6.ListBoxItem(Teleservices.fonctionsCommunes.videsinull(rs.Fields("nomexecutant")), CInt(rs.Fields("ident").Value)))
                    rs.MoveNext()
                Loop
            End If
            rs.Close()
            rs = Nothing
        End If
        '----------------------------------------------------------------
        '' Saisie des Nature Prescriptions

        ListeLettresCles = TransCAM_Library.Interface_entree_librairie.getListeChoixNgap(TransCAM_Library.structures_publiques_fse.typeChoixDetailsNGAP.JUSTIFICATIF_EXONERATION)
        List1.Items.Clear()
        Dim I As Integer
        For I = 0 To ListeLettresCles.Count - 1
            ' Each exemption entry is shown as "code - label" and keeps its code as item data.
            ' CInt requires every code to be numeric, or the conversion raises an error.
            List1.Items.Add(New Compatibility.VB6.ListBoxItem(ListeLettresCles.Item(I).code & " - " & ListeLettresCles.Item(I).libelle, CInt(ListeLettresCles.Item(I).code)))
        Next
        '' Saisie des Nature Prestiations
        ListeCouvertureCS = TransCAM_Library.Interface_entree_librairie.getListeChoixNgap(TransCAM_Library.structures_publiques_fse.typeChoixDetailsNGAP.COMPLEMENT_PRESTATION)
        List2.Items.Clear()
        Dim J As Integer
        For J = 0 To ListeLettresCles.Count - 1
            List2.Items.Add(New Compatibility.VB6.ListBoxItem(ListeLettresCles.Item(J).code & " - " & ListeLettresCles.Item(J).libelle, 0))
        Next
        ' List2 is cleared here, so it ends holding only the three fixed entries below, each with
        ' item data 0.
        List2.Items.Clear()
        List2.Items.Add(New Compatibility.VB6.ListBoxItem("N - nuit", 0))
        List2.Items.Add(New Compatibility.VB6.ListBoxItem("F - Dimanche Jour férié", 0))
        List2.Items.Add(New Compatibility.VB6.ListBoxItem("U - Urgence", 0))

        ' The CCAM search lists are initialised only when CCAM entry is enabled.
        If bCCAM Then
            '-----------------------------------------------------------------
            ' Saisie des actes codes de la Ccam
            'Initialisation des listes de recherche

            RECH_InitialiserListeRecherche()
        End If
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''
    '' PROCEDURE DET_AfficherChampsSaisie
    ''
    '' Cette procedure doit venir remplir dynamiquement
    '' les différents champs de saisie.
    '' Evitera les repetitions de chargements vers la
    '' librairies lors de tests ou tespa10
    ''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub DET_AfficherChampsSaisie()
        Dim TailleAvail As Integer
        Dim count As Integer
        ' gmanuelle.enchargementdetail acts as a re-entrancy lock. A call made while a detail load
        ' is in progress returns at once, and the flag is reset to False at the end of this
        ' method.
        If TransCAM_Library.gmanuelle.enchargementdetail = True Then
            Exit Sub
        End If
        Label2.Visible = False
        radionbis.Visible = False


        ' Cette procédure doit certainement etre appellée lorsque que l'affichage a déjà été fait
        ' Création du verrou
        TransCAM_Library.gmanuelle.enchargementdetail = True

        ' Si bNGAP 
        ' On calcule le nombre de lignes qui tiennent dans le cadre
        If bNGAP Then
            ' The number of NGAP rows that fit is the space below row 0, minus a 100-twip margin,
            ' divided into row heights, plus row 0 itself. Example: frame 3000, row top 500 and
            ' height 300 leave 2100; the loop runs while the remainder is strictly larger than
            ' 300, stopping at 300, so count is 6.
            TailleAvail = ImprimanteUtil._PixelsToTwipsY(FrameNGAP.Height) - (ImprimanteUtil._PixelsToTwipsY(presta(0).Top) + ImprimanteUtil._PixelsToTwipsY(presta(0).Height)) - 100
            count = 1
            While TailleAvail > ImprimanteUtil._PixelsToTwipsY(presta(0).Height)
                TailleAvail = TailleAvail - ImprimanteUtil._PixelsToTwipsY(presta(0).Height)
                count = count + 1
            End While
            NGAP_GenererChampsSaisie(count)
            ' nbprvis is set to the index of the last NGAP entry row.
            nbprvis = nbLignesSaisieNGAP - 1
            DET_AffichageExecutant()
            NGAP_AffichageDetail()
            NGAP_AfficherScrollbar()
        End If

        ' The complementary display runs whatever the flags, between the NGAP and CCAM passes.
        DET_Affichagecomplementaire()

        ' Si bCCAM 
        ' On calcule le nombre de lignes qui tiennent dans le cadre
        If bCCAM Then
            ' The same row count is computed for CCAM from ccam(0). The frame height used here is
            ' the one set by DET_AfficherFrames.
            TailleAvail = ImprimanteUtil._PixelsToTwipsY(FrameCCAM.Height) - (ImprimanteUtil._PixelsToTwipsY(ccam(0).Top) + ImprimanteUtil._PixelsToTwipsY(ccam(0).Height)) - 100
            count = 1
            ' The ccam(0).Height > 0 test stops the loop from running forever when the row has no
            ' height, since subtracting zero would never shrink TailleAvail.
            While ccam(0).Height > 0 AndAlso TailleAvail > ImprimanteUtil._PixelsToTwipsY(ccam(0).Height)
                TailleAvail = TailleAvail - ImprimanteUtil._PixelsToTwipsY(ccam(0).Height)
                count = count + 1
            End While
            ' Rows are created or hidden to match the count before details and the scrollbar are
            ' refreshed, because those calls work on the row controls.
            DETCCAM_GenererChampsSaisie(count)
            DET_AffichageExecutant()

            ' Affichage des champs d'honoraires dépendant de la tarification
            ' En version 7.02.85 : Il faudra dans un premier temps désaméliorer 
            ' la fenetre en ce qui concerne les albums intermediaires.
            ' Et dès que le choix dans la tarifications sera fait : Faire une modification de 
            ' il ne sera changé d'album qu'au moment où l'utilisateur cliquera sur "Valider"
            ' et non au changement dans "Tarification"
            DETCCAM_AffichageDetail(1)
            DETCCAM_AfficherScrollbar()
        End If

        '-------------------------------------------------------------------------
        TransCAM_Library.gmanuelle.enchargementdetail = False
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''
    '' PROCEDURE RECH_ActualiserSelection
    ''
    '' Rôle :
    '' Change l'étiquette du FrameRechCCAM
    '' Notamment lorsque il est question d'une recherche ciblée
    ''''''''''''''''''''''''''''''''''''''''''''
    Public Sub RECH_ActualiserSelection(ByRef optccam As Short)
        ' Values 1 to 3 choose a specific search scope in the frame title. Any other value,
        ' including 0, is shown as frequent acts.
        If optccam = 1 Then
            FrameRechCCAM.Text = "Recherche des actes CCAM [Tous]"
        ElseIf optccam = 2 Then
            FrameRechCCAM.Text = "Recherche des actes CCAM [Pour votre spécialité]"
        ElseIf optccam = 3 Then
            FrameRechCCAM.Text = "Recherche des actes CCAM [Actes personnels]"
        Else
            FrameRechCCAM.Text = "Recherche des actes CCAM [Actes fréquents]"
        End If
    End Sub

End Class
