' Fills the CCAM act search grid (Listrech) of the detail form and its tooltip array tt_tab,
' starting from the practitioner's saved search preferences. Those preferences must be loaded
' first, because they supply the search mode, the search frame, the minimum prefix length and the
' default activity and phase used by every later search. In modes 1 and 2 the library search
' returns codes, and each code is filtered and added as a row by the compatibility routine. In
' modes 3 and 4 the saved or personal acts are listed, and their stored amount is compared with
' the reference tariff. The row counter nbre_lignes and tt_tab are shared by the loader and the
' row-adding routine. Option Compare Text makes the = and <> string comparisons below
' case-insensitive.
Option Compare Text

Imports TransCAM_Library
Imports Teleservices

Partial Friend Class frmdetailCCAM
    Inherits System.Windows.Forms.Form

#Region "Variables liées à la recherche"
    '--- Contexte d'aide
    ' pour gérer l'arrêt immédiat
#End Region

    ''' <summary>
    ''' Récupération des valeurs par défaut de la recherche actes dans la table praticien
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DET_ValeursParDefautPraticien()
        Dim rsTemp As DAO.Recordset

        ''' Récupération des valeurs choisies par défaut
        rsTemp = accesbd32.bdd.OpenRecordset("select * from praticien where idps = " & identtableprat, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        ' When there is no practitioner row, the else branch applies the same fallbacks used for
        ' null fields: option 3, frame 2, two letters, activity "1", phase "0".
        If (rsTemp.EOF = False) Then
            If (Not IsDBNull(rsTemp.Fields("detailOptionRechCCAM").Value)) Then
                ' A stored value above zero is used directly as the index into Optionrccam, so it
                ' must name an existing option button (1 to 4 are used below); zero or a negative
                ' value falls back to option 3.
                If rsTemp.Fields("detailOptionRechCCAM").Value > 0 Then
                    Optionrccam(rsTemp.Fields("detailOptionRechCCAM").Value).Checked = True
                Else
                    Optionrccam(3).Checked = True
                End If
            Else
                Optionrccam(3).Checked = True
            End If
            If (Not IsDBNull(rsTemp.Fields("detailCadreRechCCAM").Value)) Then
                ' Passed later to rechercheActeCCAM as the search frame for modes 1 and 2.
                cadreRechercheCCAM = rsTemp.Fields("detailCadreRechCCAM").Value
            Else
                cadreRechercheCCAM = 2 'Tous
            End If

            If (Not IsDBNull(rsTemp.Fields("detailMinLettresRechCCAM").Value)) Then
                min_lettres_rech_acte = rsTemp.Fields("detailMinLettresRechCCAM").Value
                ' Only negative values are replaced by 2; a stored 0 is kept, and then the length
                ' test in the loader can never block a search, so even an empty prefix is
                ' searched.
                If min_lettres_rech_acte < 0 Then min_lettres_rech_acte = 2 ' par défaut
            Else
                min_lettres_rech_acte = 2 'par défaut
            End If

            ' A default is taken from the row only when the helper yields a non-empty string for
            ' the field; otherwise activity "1" is used.
            If (fonctionsCommunes.videsinull(rsTemp.Fields("defautCodeActivite")) <> "") Then
                Defaut_Activite = rsTemp.Fields("defautCodeActivite").Value
            Else
                Defaut_Activite = "1"
            End If

            If (fonctionsCommunes.videsinull(rsTemp.Fields("defautCodePhase")) <> "") Then
                Defaut_Phase = rsTemp.Fields("defautCodePhase").Value
            Else
                Defaut_Phase = "0"
            End If

        Else
            Optionrccam(3).Checked = True
            cadreRechercheCCAM = 2 'Tous
            min_lettres_rech_acte = 2 'par défaut
            Defaut_Activite = "1"
            Defaut_Phase = "0"
        End If
        ' The recordset is closed on both the found and the not-found paths.
        rsTemp.Close()
    End Sub


    ''' <summary>
    ''' Exécution de la recherche des codes actes CCAM
    ''' </summary>
    ''' <param name="pSelectActe"></param>
    ''' <remarks></remarks>
    Public Sub RECH_ChargerListeRecherche(ByVal pSelectActe As String, ByVal montant As Decimal, ByVal act As String, ByVal phase As String)
        Dim codesretour As List(Of String)
        Dim compatible As Boolean
        Dim cpt As Integer
        Dim limite As Short
        Dim montantActe As Decimal
        Dim j As Short
        Dim num_ligne As Integer
        Dim rayeactespe As Boolean
        Dim pasmodif As Boolean
        Dim reponse As Integer
        Dim ligneSelect As Integer

        ' Every exit path below, including the early ones, restores the default cursor.
        Me.Cursor = Cursors.WaitCursor
        ' The trimmed text is written back into the controls, so the prefix filter and the later
        ' comparisons see the text without spaces.
        selCCAM.Text = Trim(selCCAM.Text)
        Combmc.Text = Trim(Combmc.Text)
        ' ligneSelect holds a 1-based grid row number to select at the end; 0 means no row to
        ' select.
        ligneSelect = 0

        If (Optionrccam(1).Checked Or Optionrccam(2).Checked) Then

            ' Procéder à la recherche des codes actes autorisés dans la CCAM
            '================================================================
            RECH_InitialiserListeRecherche()
            ' Example: with a minimum of 2, typing "H" with no keyword adds a single light-red
            ' hint row in column 6 and stops before any search.
            If (Len(selCCAM.Text) < min_lettres_rech_acte And Len(Combmc.Text) = 0) Then
                Listrech.Rows.Add()
                Listrech.Rows(0).Cells(6).Style.Alignment = DataGridViewContentAlignment.TopCenter
                Listrech.Rows(0).Cells(6).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                Listrech.Rows(0).Cells(6).Value = "(Saisissez le début d'un acte (" & CStr(min_lettres_rech_acte) & " lettres min.)" & _
                        " ou choisissez un mot-clé)"
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            ' Len is used as a Boolean here, so any keyword text takes precedence over the typed
            ' code prefix.
            If (Len(Combmc.Text)) Then
                codesretour = interface_entree_CCAM.rechercheActeCCAM(Combmc.Text, True, cadreRechercheCCAM)
            Else
                ' recherche par la racine du code CCAM
                codesretour = interface_entree_CCAM.rechercheActeCCAM(selCCAM.Text, False, cadreRechercheCCAM)
            End If

            ' With no result the grid stays initialised but empty.
            If (codesretour Is Nothing) Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            nbre_lignes = 0
            limite = Val(codesretour.Count)

            ' Mode 1 passes an empty speciality, so only the prefix filter applies; mode 2 also
            ' drops acts that are not allowed for specia.
            For cpt = 0 To limite - 1
                If Optionrccam(1).Checked Then
                    compatible = RECH_AjouterActeSiCompatible(codesretour.Item(cpt), selCCAM.Text, "", Defaut_Activite, Defaut_Phase, montantActe)
                Else
                    compatible = RECH_AjouterActeSiCompatible(codesretour.Item(cpt), selCCAM.Text, specia, Defaut_Activite, Defaut_Phase, montantActe)
                End If
                If (compatible) Then
                    If Len(pSelectActe) > 0 Then
                        ' montantActe is filled ByRef by the add routine only when the act was
                        ' added. Activity and phase are not compared in this branch. A later match
                        ' overwrites an earlier one, so the last matching row wins.
                        If (pSelectActe = codesretour.Item(cpt) And montant = montantActe) Then
                            ' nbre_lignes has already been incremented by the add, so this is the
                            ' 1-based number of the row just added. Example: the first added row
                            ' gives 1, and row index 0 is selected at the end.
                            ligneSelect = nbre_lignes
                        End If
                    End If
                End If

                ' DoEvents lets the form handle user input during a long load, which is how
                ' Affichage_STOP can become set between two codes.
                Application.DoEvents()

                ' Stopping leaves the rows added so far and skips the final selection.
                If (Affichage_STOP) Then
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            Next
        ElseIf (Optionrccam(3).Checked Or Optionrccam(4).Checked) Then

            ' Procéder à la recherche de tous les actes + modèles compris
            '=================================================================
            Dim Liste_actesCCAM As New List(Of TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect)
            ' Option 3 builds the list locally from the saved entries of list 2; option 4 asks the
            ' library for the list.
            If (Optionrccam(3).Checked) Then
                Dim listeSaisiePerso As List(Of TransCAM_Library.interface_entree_CCAM.infosSaisie) = TransCAM_Library.interface_entree_CCAM.getListeSaisieCCAM
                For Each lSaisie As TransCAM_Library.interface_entree_CCAM.infosSaisie In listeSaisiePerso
                    If (lSaisie.idliste = 2) Then
                        ' String.Contains is an ordinal, case-sensitive method that Option Compare
                        ' Text does not affect, so the typed code is upper-cased before the test;
                        ' an empty box disables the filter.
                        If selCCAM.Text.Length > 0 And Not (lSaisie.code.Contains(selCCAM.Text.ToUpper) = True) Then
                            Continue For
                        End If
                        ' The same filter is applied to the keyword against the label.
                        If Combmc.Text.Length > 0 And Not (lSaisie.libelle.Contains(Combmc.Text.ToUpper) = True) Then
                            Continue For
                        End If

                        Dim cSelection As New TransCAM_Library.structures_publiques_librairie.CCAM_ActeSelect
                        cSelection.libelle = lSaisie.libelle
                        cSelection.libellelong = lSaisie.libelle
                        cSelection.code = lSaisie.code
                        cSelection.phase = "0"
                        cSelection.activite = lSaisie.activite
                        cSelection.phase = lSaisie.phase
                        ' Marks the act as personal, which turns the Pe column green below.
                        cSelection.actePerso = True
                        cSelection.montant = lSaisie.montant
                        Liste_actesCCAM.Add(cSelection)
                    End If
                Next
            Else
                ' The first argument is always False here, since this branch runs only when option
                ' 3 is unchecked.
                Liste_actesCCAM = TransCAM_Library.interface_entree_CCAM.getListeRechercheCCAM(Optionrccam(3).Checked, selCCAM.Text, Combmc.Text)
            End If

            RECH_InitialiserListeRecherche()
            nbre_lignes = 0
            Listrech.Rows.Clear()
            ' Construction de la liste
            For index As Integer = 0 To Liste_actesCCAM.Count - 1
                '[Affectation des données]
                '[   ] Récupération des caractéristiques de l'acte [code] : montant + caractéristique
                If Trim(interface_entree_generale_librairie.LireParametre(accesbd32.bdd, situcps(situec).Fields(8) & "TARIFSSECU", "0")) = "1" Then
                    ' After one Cancel, pasmodif stays True, so no more tariff prompts appear for
                    ' the rest of this load.
                    If Not pasmodif Then
                        ' Existence is checked at today's date, while the tariff is read for the
                        ' date in datprest(0).
                        If (interface_entree_CCAM.CCAM_ActeExiste(Today.Date, Liste_actesCCAM(index).code)) Then
                            If (interface_entree_CCAM.CCAM_RecupMontant(Liste_actesCCAM(index).code, Defaut_Activite, Defaut_Phase, datprest(0).Text, rayeactespe) <> Liste_actesCCAM(index).montant) Then
                                ' Yes writes the reference amount to the saved act by its id; No
                                ' changes nothing and the next act may still prompt.
                                reponse = MsgBox("Le tarif de l'acte " & Liste_actesCCAM(index).code & " a changé dans la CCAM. (de " & Liste_actesCCAM(index).montant.ToString("0.00") & " à " & interface_entree_CCAM.CCAM_RecupMontant(Liste_actesCCAM(index).code, Defaut_Activite, Defaut_Phase, datprest(0).Text, rayeactespe) & ")" & vbCrLf & "Voulez-vous le modifier maintenant ?", MsgBoxStyle.YesNoCancel)
                                If (reponse = MsgBoxResult.Cancel) Then
                                    pasmodif = True
                                ElseIf (reponse = MsgBoxResult.Yes) Then
                                    Dim m As Decimal = interface_entree_CCAM.CCAM_RecupMontant(Liste_actesCCAM(index).code, Defaut_Activite, Defaut_Phase, datprest(0).Text, rayeactespe)
                                    interface_entree_CCAM.miseAJourMontantActe(Liste_actesCCAM(index).id, m)
                                End If
                            End If
                        End If
                    End If
                End If

                ' num_ligne is the 0-based index of the new row, and nbre_lignes is the 1-based
                ' count.
                Listrech.Rows.Add()
                nbre_lignes = nbre_lignes + 1
                num_ligne = nbre_lignes - 1

                ' j walks the columns in the order created by the initialisation routine: 0 Sp, 1
                ' Pe, 2 Fr, 3 code, 4 activity, 5 phase, 6 label, 7 tariff comparison, 8 amount, 9
                ' id.
                j = 0
                ' On va commencer à préparer les cellules 
                ' Vérification si la specialité permet en priorité la facturation de l'acte 
                If (interface_entree_CCAM.CCAM_acteCompatibleAvecSpecialite(datprest(0).Text, Convert.ToUInt32(specia).ToString("00"), Liste_actesCCAM(index).code, Liste_actesCCAM(index).activite)) Then
                    Listrech.Rows(num_ligne).Cells(j).Value = "+"
                    Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                Else
                    Listrech.Rows(num_ligne).Cells(j).Style.BackColor = Color.White
                End If

                j = j + 1
                ' colonne personnel [Pe]
                If (Liste_actesCCAM(index).actePerso) Then
                    Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                    Listrech.Rows(num_ligne).Cells(j).Value = "+"
                Else
                    Listrech.Rows(num_ligne).Cells(j).Style.BackColor = Color.White
                End If

                j = j + 1
                ' colonne frequent [Freq]
                If (Liste_actesCCAM(index).frequence > 0) Then
                    Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                    Listrech.Rows(num_ligne).Cells(j).Value = "+"
                Else
                    Listrech.Rows(num_ligne).Cells(j).Style.BackColor = Color.White
                End If

                j = j + 1
                ' colonne code acte [Code]
                Listrech.Rows(num_ligne).Cells(j).Value = Liste_actesCCAM(index).code
                ' The first row whose code equals pSelectActe becomes the candidate; the activity,
                ' phase and amount checks below reset it to 0 on any difference, so a later row
                ' with the same code can still match.
                If (ligneSelect = 0 And Len(pSelectActe) > 0) Then
                    If (pSelectActe = Listrech.Rows(num_ligne).Cells(j).Value) Then
                        ligneSelect = nbre_lignes
                    End If
                End If

                ' Colonne activité [Act]
                j = j + 1
                Listrech.Rows(num_ligne).Cells(j).Value = Liste_actesCCAM(index).activite
                ' Example: if two rows share the code and the first has another activity,
                ' ligneSelect returns to 0 and the second row is tested. Once a full match holds,
                ' the ligneSelect = 0 test keeps it.
                If ligneSelect = nbre_lignes Then
                    If Listrech.Rows(num_ligne).Cells(j).Value <> act Then
                        ligneSelect = 0
                    End If
                End If

                ' colonne Phase [Ph]
                j = j + 1
                Listrech.Rows(num_ligne).Cells(j).Value = Liste_actesCCAM(index).phase
                If ligneSelect = nbre_lignes Then
                    If Listrech.Rows(num_ligne).Cells(j).Value <> phase Then
                        ligneSelect = 0
                    End If
                End If

                ' colonne Libellé [Libellé]
                j = j + 1
                Listrech.Rows(num_ligne).Cells(j).Value = Liste_actesCCAM(index).libelle
                ' Falls back to a label from outside the reference when the saved label is blank.
                If (Trim(Listrech.Rows(num_ligne).Cells(j).Value) = "") Then
                    Listrech.Rows(num_ligne).Cells(j).Value = interface_entree_CCAM.getLibelleCCAMHorsReference(Liste_actesCCAM(index).code)
                End If
                Listrech.Rows(num_ligne).Cells(j).Style.Alignment = DataGridViewContentAlignment.TopLeft

                ' CCAM
                j = j + 1
                ' Column 7 compares the reference tariff with the stored amount. "=" means equal
                ' (green), "-" means the reference is higher, "+" means it is lower (both light
                ' red), and a trailing "!" means CCAM_RecupMontant raised rayeactespe. Example:
                ' reference 25.00 against stored 23.00 gives "- ". A code unknown at today's date
                ' gives a red "?".
                If (interface_entree_CCAM.CCAM_ActeExiste(Today.Date, Liste_actesCCAM(index).code)) Then
                    If (interface_entree_CCAM.CCAM_RecupMontant(Liste_actesCCAM(index).code, Defaut_Activite, Defaut_Phase, datprest(0).Text, rayeactespe) = Liste_actesCCAM(index).montant) Then
                        If (rayeactespe) Then 'On vérifie si le montant est sous conditions de spécialité !!!!
                            Listrech.Rows(num_ligne).Cells(j).Value = "=!"
                            Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                        Else
                            Listrech.Rows(num_ligne).Cells(j).Value = "= "
                            Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                        End If
                    ElseIf (interface_entree_CCAM.CCAM_RecupMontant(Liste_actesCCAM(index).code, Defaut_Activite, Defaut_Phase, datprest(0).Text, rayeactespe) > Liste_actesCCAM(index).montant) Then
                        If (rayeactespe) Then
                            Listrech.Rows(num_ligne).Cells(j).Value = "-!"
                            Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                        Else
                            Listrech.Rows(num_ligne).Cells(j).Value = "- "
                            Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                        End If
                    Else
                        If (rayeactespe) Then
                            Listrech.Rows(num_ligne).Cells(j).Value = "+!"
                            Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                        Else
                            Listrech.Rows(num_ligne).Cells(j).Value = "+ "
                            Listrech.Rows(num_ligne).Cells(j).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                        End If
                    End If
                Else
                    Listrech.Rows(num_ligne).Cells(j).Style.BackColor = Color.Red
                    Listrech.Rows(num_ligne).Cells(j).Value = "?"
                End If
                ' montant Montant [Montant]
                j = j + 1
                ' Shows the stored amount, not the reference, with two decimals.
                Listrech.Rows(num_ligne).Cells(j).Value = Liste_actesCCAM(index).montant.ToString("0.00")
                If ligneSelect = nbre_lignes Then
                    If Liste_actesCCAM(index).montant <> montant Then
                        ligneSelect = 0
                    End If
                End If
                Listrech.Rows(num_ligne).Cells(j).Style.Alignment = DataGridViewContentAlignment.TopRight

                ' Id de la ligne [Ref]
                j = j + 1
                ' Column 9 holds the saved act's id, the same id used for the tariff update.
                Listrech.Rows(num_ligne).Cells(j).Style.Alignment = DataGridViewContentAlignment.TopRight
                Listrech.Rows(num_ligne).Cells(j).Value = Liste_actesCCAM(index).id
                ' Conserver le libellé long de l'acte enregistré
                ReDim Preserve tt_tab(num_ligne)
                ' ReDim Preserve resizes tt_tab to exactly num_ligne + 1 entries each time, so
                ' after the loop it holds one long label per grid row, indexed like the rows.
                tt_tab(num_ligne) = Liste_actesCCAM(index).libellelong
            Next
        End If
        ' ligneSelect is 1-based, so the grid index is one less.
        If ligneSelect > 0 Then
            Listrech.Rows(ligneSelect - 1).Selected = True
            Listrech.Focus()
            RECH_MontrerSelection()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Mettre en place sur le grid les entêtes de colonnes
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RECH_InitialiserListeRecherche()
        Dim indice As Short
        Dim tt As Object
        Dim ll As Object

        ' Pour choisir libellés sur l'écran + largueurs des colonnes
        tt = {"Sp", "Pe", "Fr", "Code", "Act", "Ph", "Libellé", "Ref", "Montant", "", "NoMoreWar"}
        ' Widths are divided by 15 below: 320 gives 21 and 4930 gives 329 after CInt rounding.
        ' Both arrays must keep 11 entries to match the 0 to 10 loop.
        ll = {320, 320, 300, 1200, 360, 320, 4930, 380, 900, 15, 15}
        ' Rows and columns are cleared together, so every search rebuilds the grid from scratch.
        Listrech.Rows.Clear()
        Listrech.Columns.Clear()
        For indice = 0 To 10
            Listrech.Columns.Add("Col" & Trim(Str(indice)), tt(indice))
            Listrech.Set_Colwidth(indice, CInt(ll(indice) / 15))
            Listrech.Columns(indice).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter
        Next
        '==Fin Paramétrage

        ReDim tt_tab(1)
        If Optionrccam(1).Checked Or Optionrccam(2).Checked Then
            tt_tab(1) = "Autorisé pour votre spécialité / Personnels / Fréquents / " &
                    "Code de l'acte / Activité / Phase / Libellé acte / Modifié dans le référentiel CCAM / Montant de l'acte"
        Else
            tt_tab(1) = "Autorisé pour votre spécialité / Personnels / Fréquents / " &
                    "Code de l'acte CCAM / Activité / Phase / Libellé acte / Modifié par rapport au référentiel CCAM / Montant de l'acte"
        End If
    End Sub
    ''' <summary>
    ''' Rajouter ou pas la ligne et formatter la ligne dans le Griz
    ''' </summary>
    ''' <param name="act"></param>
    ''' <param name="racine"></param>
    ''' <param name="specia_sel"></param>
    ''' <param name="activite"></param>
    ''' <param name="phase"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RECH_AjouterActeSiCompatible(ByRef act As String, ByRef racine As String, ByRef specia_sel As String, ByRef activite As String, ByRef phase As String, ByRef outMontant As Decimal) As Boolean
        Dim mtt As String        ' montant de l'acte
        Dim num_ligne As Integer
        Dim i As Short
        ' on vérifie si le début du code  entré par l'utilisateur "racine" 
        ' correspond au code de l'acte en cours d'étude [act]

        If (UCase(Strings.Left(act, Len(racine))) <> UCase(racine)) Then
            RECH_AjouterActeSiCompatible = False
            Return RECH_AjouterActeSiCompatible
        End If

        ' An empty speciality (mode 1) skips the allowance check entirely.
        If Len(specia_sel) > 0 Then
            ' on teste si act correspond à une autorisation donnée 
            '  liée dans la CCAM à la specialite_sel  
            If Not interface_entree_CCAM.CCAM_acteCompatibleAvecSpecialite(datprest(0).Text, Convert.ToInt32(specia_sel).ToString("00"), act, activite) Then
                ' act pas compatible avec specialite_sel donnée => on ne l'affiche pas.
                RECH_AjouterActeSiCompatible = False
                Return RECH_AjouterActeSiCompatible
            End If
        End If
        ' l'acte est compatible on va le sauvegarder dans le tableau
        With Listrech
            ' ligne pour le nouvel acte
            .Rows.Add()
            ' Shares nbre_lignes with the caller, which reads it right after this call to locate
            ' the row just added.
            nbre_lignes = nbre_lignes + 1
            num_ligne = nbre_lignes - 1

            ' On vérifie si la specialite permet en priorité la facturation de l'acte
            i = 0
            ' Column 0 always tests the form's own specia, even when specia_sel was empty.
            If (interface_entree_CCAM.CCAM_acteCompatibleAvecSpecialite(datprest(0).Text, Convert.ToInt32(specia).ToString("00"), act, activite)) Then
                .Rows(num_ligne).Cells(i).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                .Rows(num_ligne).Cells(i).Value = "+"
            Else
                .Rows(num_ligne).Cells(i).Style.BackColor = Color.White
            End If

            ' colonne personnel [PERS]
            i = 1
            Dim rayeactespe As Boolean
            ' Reads the reference tariff for the given activity and phase, hands it back through
            ' outMontant and also sets rayeactespe.
            Dim montantActe As Decimal = interface_entree_CCAM.CCAM_RecupMontant(act, activite, phase, datprest(0).Text, rayeactespe)
            outMontant = montantActe
            ' The Pe and Fr columns use the same call with the last two flags swapped.
            If (interface_entree_CCAM.possedeActeCCAMPraticien(act, montantActe, activite, phase, True, False)) Then
                .Rows(num_ligne).Cells(i).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                .Rows(num_ligne).Cells(i).Value = "+"
            Else
                .Rows(num_ligne).Cells(i).Style.BackColor = Color.White
            End If

            ' colonne frequent [FREQ]
            i = 2
            If (interface_entree_CCAM.possedeActeCCAMPraticien(act, montantActe, activite, phase, False, True)) Then
                .Rows(num_ligne).Cells(i).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                .Rows(num_ligne).Cells(i).Value = "+"
            Else
                .Rows(num_ligne).Cells(i).Style.BackColor = Color.White
            End If

            ' colonne code acte [Code]
            i = 3
            .Rows(num_ligne).Cells(i).Value = act

            ' Colonne activité [Act]
            i = 4
            .Rows(num_ligne).Cells(i).Value = activite

            ' colonne Phase [Ph]
            i = 5
            .Rows(num_ligne).Cells(i).Value = phase

            ' colonne libellé [Libellé]
            i = 6
            .Rows(num_ligne).Cells(i).Value = interface_entree_CCAM.CCAM_RecupLibelle(False, act)
            .Rows(num_ligne).Cells(i).Style.Alignment = DataGridViewContentAlignment.TopLeft

            ' colonne montant  [Montant]
            i = 7
            mtt = interface_entree_CCAM.CCAM_RecupMontant(act, activite, phase, datprest(0).Text, rayeactespe)
            ' When rayeactespe is set, column 7 shows a light-red "!".
            If (Not rayeactespe) Then ' si on a bien le droit de facturer cet acte
                .Rows(num_ligne).Cells(i).Style.BackColor = Color.White
            Else
                .Rows(num_ligne).Cells(i).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                .Rows(num_ligne).Cells(i).Value = "!"
            End If

            ' colonne montant  [Montant]
            i = 8
            ' mtt holds the tariff as text, and it is converted back with CDbl only for display.
            .Rows(num_ligne).Cells(i).Value = CDbl(mtt).ToString("0.00")
            .Rows(num_ligne).Cells(i).Style.Alignment = DataGridViewContentAlignment.TopRight

            ReDim Preserve tt_tab(num_ligne)
            ' Keeps one long label per row in tt_tab, indexed like the grid rows, as in the
            ' saved-act branch.
            tt_tab(num_ligne) = interface_entree_CCAM.CCAM_RecupLibelle(True, act)
        End With
        ' True tells the caller a row was added and outMontant is valid.
        RECH_AjouterActeSiCompatible = True
    End Function
    ''' <summary>
    ''' Montrer la ligne dans le Grid
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RECH_MontrerSelection()
    End Sub
End Class
