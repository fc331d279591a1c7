' Shows the practitioner's personal tariffs, CCAM acts and saved entries (grouped into lists that
' appear as tabs) and lets the user build a "+"-joined entry in tbSaisie that is written back to
' the current invoice line saisiefse(pfds.ligec). Load opens CCAM, fills the grids and builds one
' tab per CCAM_Liste row, followed by a final "+" tab for managing lists; Tabstrip1_Click then
' switches which grid and which buttons are visible. Typing in tbRecherche arms Timer1, whose
' single tick moves the grid selection to the first row matching the typed prefix. Closing only
' hides the form, and each show runs VisibleChanged again, which reloads the entry from the
' invoice line and saves the window size and tab to the ini file tcecini. getBaseRembSaisie prices
' a saved entry line by line and temporarily swaps the shared practitioner globals to do so.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.ServiceModel.Description
Imports TransCAM_Library.Strfse
Imports TransCAM_Library.interface_entree_CCAM
Imports Fisigrille
Imports Teleservices
Imports TransCAM_Library
Imports TransCAM_Library.CCAMmod

''' <summary>
''' The form is reused rather than rebuilt: Closing cancels the close, and VisibleChanged resets the
''' editing state on every show.
''' </summary>
Friend Class ListeActes
    Inherits System.Windows.Forms.Form
	'action      : affichage des tarifs personnels,des honoraires CCAM et possibilité d'insérer d'une saisie dans une facture
	'Fonction    : - Possibilité de faire une recherche incrémentale sur le nom des tarifs personnels
	'                  en tapant directement au clavier,
	'              - Sortie par [ESC]
    '---------------------------------------------------------------------------------/

    '-----------------------------------------------------------------------------tarif perso
    'Ecran de consultation des tarifs personnels et du prix des prestations réel.
    'On peut rechercher un tarif perso par n'importe quel nobre de caractère

    Private Const MIN_WIDTH As Short = 3790
    Private Const MIN_HEIGHT As Short = 4560

    ''' <summary>
    ''' ColorTranslator.FromOle reads these as 0x00BBGGRR, so ROUGECLAIR is a light red and
    ''' VERTCLAIR a light green. Green marks an amount equal to the computed one, and red marks a
    ''' different amount.
    ''' </summary>
    Private Const ROUGECLAIR As Integer = CInt(&HC0C0FF) '&hFFC0C0
    Private Const VERTCLAIR As Integer = CInt(&HC0FFC0) '&HC0FFC0

    ''' <summary>
    ''' Search text handled by the last Timer1 tick. A tick only searches when the text differs from
    ''' this value. Tabstrip1_Click sets it back to "" so that the same text is searched again in
    ''' the newly shown grid.
    ''' </summary>
    Dim old As String

    ''' <summary>
    ''' Set to activity "1" and phase "0" in Load. These are passed to CCAM_RecupMontant whenever an
    ''' act is priced from the CCAM tab.
    ''' </summary>
    Dim Defaut_Activite As String
    Dim Defaut_Phase As String

    ''' <summary>
    ''' Text of tbSaisie captured each time the form is shown. ActiverBouton offers "Enregistrer
    ''' cette saisie" only while tbSaisie still equals it.
    ''' </summary>
    Dim saisie_origine As String
    ''' <summary>
    ''' Becomes True as soon as a saved entry is picked, which makes ActiverBouton switch Command1
    ''' to a disabled "Modifier cette saisie". It is set back to False on each show and after a
    ''' deletion.
    ''' </summary>
    Dim enregistrementimpossible As Boolean

    ''' <summary>
    ''' Total montantpaye of the invoice prestations linked to the current line, summed in
    ''' PositionnerEcran.
    ''' </summary>
    Dim montanttbsaisie As Double

    ''' <summary>
    ''' Runs parallel to the FGPerso rows: item i is the bare acte_saisi code of row i, while the
    ''' grid cell shows "code : libellé". SelectionnerActe and Timer1_Tick read the code by row
    ''' index.
    ''' </summary>
    Dim listeLibellesActeNGAP As New List(Of String)

    Dim rowsSaisie As New Dictionary(Of Integer, Fisigrille.Fisigrille)

    ''' <summary>
    ''' Cancelling keeps the instance and its loaded grids alive. Hiding it raises VisibleChanged,
    ''' which saves size and tab, because a cancelled close never reaches FormClosed.
    ''' </summary>
    Private Sub ListeActes_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Visible = False
    End Sub

    Private Sub ListeActes_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    ''' <summary>
    ''' The action depends on the tab. The first tab opens paramListeActes and reloads the tariffs.
    ''' The list tabs either save the entry or open the modification dialog. The last "+" tab does
    ''' nothing. Timer1 is stopped around the dialogs and re-armed afterwards, so a pending search
    ''' tick runs only after they close.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Timer1.Enabled = False
        If Tabstrip1.SelectedIndex = 0 Then 'Liste des tarifs perso
            paramListeActes.TopMost = True
            paramListeActes.ShowDialog()
            ChargerTarifsPersonnels()
        ElseIf Tabstrip1.SelectedIndex <> 0 And Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1 Then 'Saisies enregistrees
            ' The caption decides between saving and modifying; ActiverBouton keeps it in step
            ' with the state.
            If Command1.Text = "Enregistrer cette saisie" Then
                EnregistrerSaisie()
            Else
                If FGsaisies.SelectedCells.Count > 0 Then
                    Dim frmMod As New FrmModificationSaisie
                    ' Centres the dialog over this form by halving the difference in size.
                    ' Example: form at Top 100 with Height 600 and a dialog of Height 200 give Top
                    ' 100+300-100 = 300.
                    frmMod.Top = CInt(Me.Top + (Me.Height / 2) - (frmMod.Height / 2))
                    frmMod.Left = CInt(Me.Left + (Me.Width / 2) - (frmMod.Width / 2))
                    ' Column 0 of FGsaisies holds the saved entry's id, which the dialog edits.
                    frmMod.indexSaisie = CInt(FGsaisies.Rows(FGsaisies.SelectedCells(0).RowIndex).Cells(0).Value)
                    frmMod.TopMost = True
                    frmMod.ShowDialog()
                    ChargerSaisiesEnregistrees()
                End If
            End If
        Else
        End If
        Timer1.Enabled = True
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        'Annuler
        Me.Visible = False
    End Sub

    '-------------------------------------------------------------------------------------------
    '- FONCTION CALCULANT  LA BASE DE REMBOUSEMENT D'UNE SAISIE  CCAM
    '-------------------------------------------------------------------------------------------
    Public Shared Function getBaseRembSaisie(ByVal idSaisie As Integer) As Double

        ' Computes the reimbursement base of a saved entry from its CCAM_Saisieligne rows, taken
        ' in idligne order. Each line is priced with CCAM_RecupMontant at the invoice date
        ' facfse.ident.datfse. Codes of three characters or fewer that price at zero fall back to
        ' the NGAP tariff. The price then goes through the modifiers and arrondi1, is halved when
        ' association is "2", and is multiplied by the coefficient (0 counts as 1). Example: a
        ' 30.00 line with association "2" and no coefficient adds 15.00. When the entry or its
        ' CCAM_InfosPraticien row is missing, the result is 0 and a log line is written.
        Dim snapLignes As DAO.Recordset

        Dim requete As String

        Dim montRemb As Double

        ' idSaisie is an Integer, so the concatenation always produces a plain numeric literal in
        ' the SQL.
        requete = "select * from CCAM_Saisieligne where idsaisie=" & idSaisie & " order by idligne"

        snapLignes = CCAM_db.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)

        Dim indexLignePAV As Integer

        Dim indexLigne As Integer
        indexLignePAV = -1
        indexLigne = 0

        ' An entry with no lines is only logged. The loops below then do nothing, and 0 is
        ' returned.
        If snapLignes.EOF Then
            CommonServices.Log("Pas de CCAM_Saisieligne idSaisie = " & idSaisie)
        End If
        ' First pass over all lines. indexLignePAV ends on the position of the last line whose
        ' acte is "PAV", or stays -1 when there is none.
        Do While Not snapLignes.EOF
            Dim acteCCAM As String = CType(snapLignes.Fields("acte").Value, String)
            If acteCCAM = "PAV" Then
                indexLignePAV = indexLigne
            End If
            indexLigne = indexLigne + 1
            snapLignes.MoveNext()
        Loop

        indexLigne = 0
        montRemb = 0.0

        'Récupération depuis la base[CCAM_Saisie]
        requete = "select * from CCAM_Saisie where id=" & idSaisie
        Dim snapSaisie As DAO.Recordset = CCAM_db.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)

        ' The practitioner lookups depend on the entry's idps, so they only run when the
        ' CCAM_Saisie row exists.
        If Not snapSaisie.EOF Then
            Dim valIdps = accesbd32.videsinull(snapSaisie.Fields("idps"))

            requete = "select * from CCAM_InfosPraticien where idps=" & valIdps
            Dim snapInfosPraticien As DAO.Recordset = CCAM_db.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot, dbOptions)

            If Not snapInfosPraticien.EOF Then
                Dim situ As Integer
                'Récupération de l'idps et de la date dans la table CCAM_Saisie pour 
                'Accéder aux données infos praticien spécifique à la saisie
                requete = "select * from praticien where idps=" & valIdps
                ' This replaces the global current practitioner situation (situcps, situec) with
                ' the one that owns the saved entry, for its prices; the current practitioner's is
                ' put back once the entry is priced.
                Dim situationCourante = situcps(1), porteurCourant = bloc1cps, situecCourant = situec
                ' The praticien row is opened into the shared accesbd32.snappass before
                ' charger_cps_manuelle(1) runs. When no row matches, the globals are left
                ' untouched and the prices use the current practitioner's situation.
                accesbd32.snappass = bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
                If Not accesbd32.snappass.EOF And Not accesbd32.snappass.BOF Then
                    situ = 1
                    charger_cps_manuelle(situ)
                    situec = 1 ' Initialisation de l'index du tableau situcps() à la situation 1.
                End If

                'Inscription des données spécifiques à la saisie concernée dans le praticien courant

                Try

                    ' The first pass left the recordset at EOF, so it must be rewound before
                    ' pricing.
                    snapLignes.MoveFirst()
                    Do While Not snapLignes.EOF
                        Dim acteCCAM As String = CType(snapLignes.Fields("acte").Value, String)

                        Dim unInfoActe As New interface_entree_CCAM.infoActeCCAM

                        ' The grouping code comes from CCAM for the act, its activity and the
                        ' invoice date. When CCAM returns "", the regroupement value stored on the
                        ' line is used instead.
                        unInfoActe.codeRegroupement = CCAMmod.CCAM_RecupCodeRegroupement(acteCCAM, accesbd32.videsinull(snapLignes.Fields("activite")), (facfse.ident.datfse))

                        If unInfoActe.codeRegroupement = "" Then
                            unInfoActe.codeRegroupement = accesbd32.videsinull(snapLignes.Fields("regroupement"))
                        End If

                        Dim associe As Boolean

                        ' The price is taken at the invoice's date rather than at the date the
                        ' entry was saved, so the same entry can price differently on different
                        ' invoices.
                        unInfoActe.prixUnitaire = interface_entree_CCAM.CCAM_RecupMontant(acteCCAM, accesbd32.videsinull(snapLignes.Fields("activite")), accesbd32.videsinull(snapLignes.Fields("phasetraitement")), facfse.ident.datfse, associe)


                        ' Only short codes whose CCAM price is zero fall back to the NGAP tariff
                        ' table, looked up for today's date. A CCAM code that is missing at that
                        ' date stays at 0.
                        If unInfoActe.prixUnitaire = 0D And Len(acteCCAM) <= 3 Then

                            Dim snapActesNGAP = getRecordsetTarifSecu(Date.Now, acteCCAM, False)

                            If Not snapActesNGAP Is Nothing Then
                                'on récupère les montants de ce que remboursera la secu
                                If Not snapActesNGAP.EOF Then
                                    ' A null prixconv becomes 0 through zerorsinull, so the line
                                    ' then adds nothing.
                                    unInfoActe.prixUnitaire = CDec(zerorsinull(snapActesNGAP.Fields("prixconv")))
                                End If

                                snapActesNGAP.Close()
                                snapActesNGAP = Nothing
                            End If

                        End If

                        'application des modificateurs
                        Dim gtypmodifi As New Strfse.tableaumodificateursCCAM
                        ' modAMO is sized 0..5, and the modifier characters fill slots 1 upward,
                        ' leaving slot 0 empty. Example: "KA" gives modAMO(1)="K" and
                        ' modAMO(2)="A".
                        ReDim gtypmodifi.modAMO(5)

                        Dim textMod = accesbd32.videsinull(snapLignes.Fields("modamo"))
                        For i = 1 To textMod.Length
                            gtypmodifi.modAMO(i) = textMod(i - 1)
                        Next

                        Dim prixApresModificateurs As Double

                        prixApresModificateurs = appliqueModificateursManuel(gtypmodifi, unInfoActe.prixUnitaire)

                        ' Rounding happens per line after the modifiers, and again on the final
                        ' sum, so the total is a sum of already rounded line amounts.
                        prixApresModificateurs = arrondi1(prixApresModificateurs)

                        ' Association "2" halves the modified price before rounding. Example:
                        ' 30.00 becomes 15.00. The value goes through MontantPoint2Virgule before
                        ' CDbl so that the conversion follows the decimal-comma format.
                        If accesbd32.videsinull(snapLignes.Fields("association")) = "2" Then
                            prixApresModificateurs = arrondi1(CDbl(interface_entree_generale_librairie.MontantPoint2Virgule(prixApresModificateurs)) / 2)
                        End If

                        Dim coef As Double

                        ' A null or zero coefficient is treated as 1, so an unset line counts
                        ' once. Example: coefficient 2 on a 15.00 line adds 30.00.
                        coef = zerosinullSng(snapLignes.Fields("coefficient"))
                        If coef = 0 Then
                            coef = 1
                        End If
                        montRemb = montRemb + (prixApresModificateurs * coef)

                        indexLigne = indexLigne + 1

                        snapLignes.MoveNext()
                    Loop

                Catch ex As Exception
                    ' The Catch swallows the error, so the lines priced before the failure stay in
                    ' montRemb, the remaining lines are skipped, and the globals are still
                    ' restored below.
                    CommonServices.Log("Erreur pbl sur CCAM_Saisieligne avec idsaisie=" & idSaisie & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
                End Try
                ' Puts back the current practitioner's situation saved before the swap. This runs
                ' whether or not the loop failed.
                situcps(1) = situationCourante
                bloc1cps = porteurCourant
                situec = situecCourant
            Else
                CommonServices.Log("Pas de CCAM_InfosPraticien : " & valIdps)
            End If
            snapInfosPraticien.Close()
        Else
            CommonServices.Log("Pas de saisie : " & idSaisie)
        End If
        snapSaisie.Close()

        snapLignes.Close()

        ' Final rounding of the summed line amounts.
        montRemb = arrondi1(montRemb)

        Return montRemb

    End Function

    ''' <summary>
    ''' Rebuilds FGsaisies with the saved entries whose idliste equals the Tag of the selected tab,
    ''' which is a CCAM_Liste id. Columns are id, label, code, stored amount with a marker, and
    ''' shortcut. The marker compares getBaseRembSaisie with the stored amount: "=" when they are
    ''' equal (green), "-" when the computed base is higher, and "+" when it is lower (both red).
    ''' Example: stored 25.00 and computed 23.00 show "25.00 €  (+)" on red.
    ''' </summary>
    Private Sub ChargerSaisiesEnregistrees()
        ' Layout is suspended while rows are added one by one and resumed at the end.
        FGsaisies.SuspendLayout()

        FGsaisies.Rows.Clear()

        Dim datecorecte As Boolean
        datecorecte = True
        Dim lesSaisies As List(Of infosSaisie) = getListeSaisieCCAM()
        Dim ind As Decimal
        Dim aff As String
        aff = ""
        Dim frcPrixPerso As Boolean
        For i = 0 To lesSaisies.Count - 1
            If datecorecte Then
                datecorecte = False
            Else
            End If

            ' With Option Strict Off the Tag is compared late-bound. The "+" tab has no Tag, so on
            ' that tab no entry is listed.
            If Tabstrip1.SelectedTab.Tag = lesSaisies(i).idliste Then
                FGsaisies.Rows.Add(lesSaisies(i).id, lesSaisies(i).libelle, lesSaisies(i).code)

                Dim montantTarifVentile As Double
                ' The comparison needs a valid date on the current invoice line. Without one, the
                ' amount is shown without a marker or colour.
                If IsDate(saisiefse(pfds.ligec).datesaisie) Then
                    Dim datesaisie As Date = saisiefse(pfds.ligec).datesaisie
                    ' Each listed entry is priced again from the database, so the cost grows with
                    ' the number of entries and of their lines.
                    montantTarifVentile = CDbl(getBaseRembSaisie(lesSaisies(i).id))

                    If montantTarifVentile = CDbl(lesSaisies(i).montant) Then
                        If frcPrixPerso Then
                            aff = "=!"
                            FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(3).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                        Else
                            aff = "="
                            FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(3).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                        End If
                    Else
                        If montantTarifVentile > CDbl(lesSaisies(i).montant) Then
                            If frcPrixPerso Then
                                aff = "-!"
                                FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(3).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                            Else
                                aff = "-"
                                FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(3).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                            End If
                        Else
                            If frcPrixPerso Then
                                aff = "+!"
                                FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(3).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                            Else
                                aff = "+"
                                FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(3).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                            End If
                        End If
                    End If
                Else
                    aff = ""
                End If

                If aff.Length > 0 Then
                    FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(3).Value = lesSaisies(i).montant.ToString("0.00") & " € " & "(" & aff & ")"

                Else
                    FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(3).Value = lesSaisies(i).montant.ToString("0.00") & " € "
                End If
                ' The shortcut column is added in Load after the first fill, so on that first call
                ' the row has only four cells and the value is skipped.
                If FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells.Count > 4 Then
                    FGsaisies.Rows(FGsaisies.Rows.Count - 1).Cells(4).Value = lesSaisies(i).raccourci
                End If

            Else
                aff = ""
            End If
        Next i
        FGsaisies.ClearSelection()
        FGsaisies.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Fills FGPerso from the saisie_actes table suffixed by posteuro. It keeps rows for the
    ''' current situation's speciality or "ALL", leaves out FERIE, NUIT, FERIESFI, NUITSFI and rows
    ''' flagged pasliste, and sorts by code. Each row shows "code : libellé of prestations" and the
    ''' price with two decimals, and the bare code goes into listeLibellesActeNGAP at the same
    ''' index.
    ''' </summary>
    Private Sub ChargerTarifsPersonnels()
        'Tarifs personel
        Dim requete As String
        Dim snapnat As DAO.Recordset
        Dim datecorecte As Boolean
        datecorecte = True

        FGPerso.Rows.Clear()
        listeLibellesActeNGAP.Clear()

        'suffixe utilisateur securite
        requete = "Select * from saisie_actes" & posteuro & " where " & "(specialite='" & Trim(Str(CDbl(situcps(situec).Fields(13)))) & "' or specialite='ALL') and acte_saisi<>'FERIE' and acte_saisi<>'NUIT' and acte_saisi<>'FERIESFI' and acte_saisi<>'NUITSFI' and pasliste = false order by acte_saisi"

        snapnat = bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        Do While Not snapnat.EOF
            Dim valeur As String = accesbd32.videsinull(snapnat.Fields("acte_saisi"))

            ' Apostrophes in the code are doubled so that they do not end the SQL string literal.
            Dim snapPrestations = bdd.OpenRecordset("select * from prestations where code='" & Replace(accesbd32.videsinull(snapnat.Fields("acte")), "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset, dbOptions)
            If Not snapPrestations.EOF Then

                valeur = valeur & " : " & accesbd32.videsinull(snapPrestations.Fields("Libelle"))
            End If
            snapPrestations.Close()

            FGPerso.Rows.Add(valeur, zerorsinull(snapnat.Fields("prix_acte")).ToString("0.00") & " €     ")
            ' Added in the same loop pass as the grid row, which keeps list index and row index
            ' aligned.
            listeLibellesActeNGAP.Add(accesbd32.videsinull(snapnat.Fields("acte_saisi")))
            snapnat.MoveNext()
        Loop
        snapnat.Close()
        snapnat = Nothing

        FGPerso.ClearSelection()
    End Sub

    ''' <summary>
    ''' Fills FGccam with the acts returned by getListeRechercheCCAM(True, "", ""). Each act's
    ''' stored amount is compared with the CCAM price for the default activity and phase at the
    ''' current invoice line's date. The markers are "= ", "- " and "+ " as in FGsaisies. A "!"
    ''' instead of the space means CCAM_RecupMontant set frcPrixPerso. "? " on red means the act
    ''' does not exist at that date.
    ''' </summary>
    Private Sub ChargerActesPersonnelsCCAM()

        Dim aff As String
        aff = ""
        FGccam.Rows.Clear()
        Dim datecorecte As Boolean
        datecorecte = True
        Dim frcPrixPerso As Boolean
        'ici supposé que recherche avec liste zéro!!!
        Dim lesActes As List(Of structures_publiques_librairie.CCAM_ActeSelect) = getListeRechercheCCAM(True, "", "")


        For i = 0 To lesActes.Count - 1
            If datecorecte Then
                datecorecte = False
            Else
            End If
            FGccam.Rows.Add()
            FGccam.Rows(FGccam.Rows.Count - 1).Cells(0).Value = lesActes(i).libelle
            FGccam.Rows(FGccam.Rows.Count - 1).Cells(1).Value = lesActes(i).code

            If IsDate(saisiefse(pfds.ligec).datesaisie) Then
                Dim datesaisie As Date = saisiefse(pfds.ligec).datesaisie
                If interface_entree_CCAM.CCAM_ActeExiste(datesaisie, lesActes(i).code) = True Then
                    ' frcPrixPerso is passed by reference and filled by CCAM_RecupMontant. The
                    ' branch taken then chooses between the "!" and plain markers.
                    If interface_entree_CCAM.CCAM_RecupMontant(lesActes(i).code, Defaut_Activite, Defaut_Phase, datesaisie, frcPrixPerso) = lesActes(i).montant Then
                        If frcPrixPerso Then
                            aff = "=!"
                            FGccam.Rows(FGccam.Rows.Count - 1).Cells(2).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                        Else
                            aff = "= "
                            FGccam.Rows(FGccam.Rows.Count - 1).Cells(2).Style.BackColor = ColorTranslator.FromOle(VERTCLAIR)
                        End If
                    Else
                        If interface_entree_CCAM.CCAM_RecupMontant(lesActes(i).code, Defaut_Activite, Defaut_Phase, datesaisie, frcPrixPerso) > lesActes(i).montant Then
                            If frcPrixPerso Then
                                aff = "-!"
                                FGccam.Rows(FGccam.Rows.Count - 1).Cells(2).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                            Else
                                aff = "- "
                                FGccam.Rows(FGccam.Rows.Count - 1).Cells(2).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                            End If
                        Else
                            If frcPrixPerso Then
                                aff = "+!"
                                FGccam.Rows(FGccam.Rows.Count - 1).Cells(2).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                            Else
                                aff = "+ "
                                FGccam.Rows(FGccam.Rows.Count - 1).Cells(2).Style.BackColor = ColorTranslator.FromOle(ROUGECLAIR)
                            End If

                        End If
                    End If
                Else
                    FGccam.Rows(FGccam.Rows.Count - 1).Cells(2).Style.BackColor = Color.Red
                    aff = "? "
                End If

            Else
            End If
            ' The amount is written with its marker in brackets. Example: 41.80 priced the same
            ' gives "41.80 € (= )". SelectionnerActe later reads this text back with Val.
            FGccam.Rows(FGccam.Rows.Count - 1).Cells(2).Value = lesActes(i).montant.ToString("0.00") & " € " & "(" & aff & ")"

        Next i

        FGccam.ClearSelection()
    End Sub

    ''' <summary>
    ''' Index 2 is the third tab, where the selected saved entry is applied to the invoice line. On
    ''' the other tabs the typed text is copied as it stands.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        'Ok
        If Tabstrip1.SelectedIndex = 2 Then
            RecupererSaisie()
        Else
            saisiefse(pfds.ligec).prestasaisie = tbSaisie.Text
        End If
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Deletes the selected saved entry. On Error jumps to the end on any failure, for example when
    ''' no cell is selected. On success the list is reloaded, the original text is restored and
    ''' saving becomes possible again. When the deletion is refused, both buttons are disabled.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        'Supprimer une saisie de la BD CCAM_Saisie
        On Error GoTo L0
        If supprimerSaisieCCAM(CInt(FGsaisies.Rows.Item(FGsaisies.SelectedCells(0).RowIndex).Cells(0).Value)) Then

            ChargerSaisiesEnregistrees()
            tbSaisie.Text = saisie_origine
            enregistrementimpossible = False
            PositionnerEcran()
            ActiverBouton()
        Else
            Command4.Enabled = False : Command1.Enabled = False
        End If
L0:
    End Sub

    Private Sub SelectionnerSaisie(ByRef Button As System.Windows.Forms.MouseButtons)
        ' Set before anything else so that ActiverBouton sees a picked entry and disables saving.
        enregistrementimpossible = True
        If FGsaisies.SelectedCells.Count = 0 Then Exit Sub
        ' Replaces tbSaisie with the stored text of the entry whose id is in column 0.
        tbSaisie.Text = interface_entree_CCAM.getTexteSaisie(CInt(FGsaisies.Rows.Item(FGsaisies.SelectedCells(0).RowIndex).Cells(0).Value))
        ActiverBouton()

        ' Lets the new text paint before the invoice line is rewritten.
        System.Windows.Forms.Application.DoEvents()

        ' Any button other than Left also hides the form. Keyboard Enter passes 2, which is not
        ' MouseButtons.Left (that value is &H100000), so Enter applies the entry and closes.
        If Button = System.Windows.Forms.MouseButtons.Left Then
            RecupererSaisie()
        Else
            RecupererSaisie()
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Opening CCAM must succeed before any grid is filled; on failure the form is hidden and
    ''' loading stops. The grids are filled before the tabs are rebuilt by chargerListes. The saved
    ''' tab (1 to 4 in the ini file) is then mapped to an index of 0 to 3. Tabstrip1_Click is called
    ''' directly because setting SelectedIndex does not raise Click.
    ''' </summary>
    Private Sub ListeActes_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Defaut_Activite = "1"
        Defaut_Phase = "0"

        ' On failure the form is hidden and loading stops.
        If Not interface_entree_CCAM.initialiserCCAM() Then
            MsgBox("Erreur d'ouverture de la base CCAM.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "TransCAM")
            Me.Visible = False
            Exit Sub
        End If

        Dim x As Short
        ' Ten DoEvents passes let pending window messages run before the database-heavy loading.
        For x = 1 To 10
            System.Windows.Forms.Application.DoEvents()
        Next x


        ChargerTarifsPersonnels()
        ChargerActesPersonnelsCCAM()
        ChargerSaisiesEnregistrees()

        PositionnerEcran()
        ' chargerListes clears and recreates every tab page, so the saved tab can only be restored
        ' after it.
        chargerListes()


        'ajout colonne raccourci
        Dim colonne As New DataGridViewTextBoxColumn
        colonne.HeaderText = "Raccourci"
        colonne.Name = "raccourci"
        colonne.ReadOnly = True

        ' The shortcut column is added here, after the first ChargerSaisiesEnregistrees, which is
        ' why that method checks the cell count.
        FGsaisies.Columns.Add(colonne)

        Dim nomPraticienCourant = ""
        interface_entree_CCAM.initialiserPraticienCourantCCAM(nomPraticienCourant)

        'select la dernière tab sélectionnée
        Select Case GetPrivateProfileInt("ListeActes", "tabstrip", 1, tcecini)
            Case 1
                Tabstrip1.SelectedIndex = 0
            Case 2
                Tabstrip1.SelectedIndex = 1
            Case 3
                Tabstrip1.SelectedIndex = 2
            Case 4
                Tabstrip1.SelectedIndex = 3
        End Select
        Tabstrip1_Click(Tabstrip1, New EventArgs)

        ' Captured after PositionnerEcran has filled tbSaisie from the invoice line, so an
        ' unchanged entry can be saved.
        saisie_origine = tbSaisie.Text

        ActiverBouton()

        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' The three grids share one position and are resized identically, so that switching tabs only
    ''' toggles visibility. Each grid spans the client width minus 14 pixels and stops 4 pixels
    ''' above lbl1.
    ''' </summary>
    Private Sub ListeActes_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Dim nh, nw As Integer
        nw = ImprimanteUtil._PixelsToTwipsX(ClientSize.Width) - MIN_WIDTH
        nh = ImprimanteUtil._PixelsToTwipsY(ClientSize.Height) - MIN_HEIGHT

        FGPerso.Height = lbl1.Top - FGPerso.Top - 4
        FGccam.Height = lbl1.Top - FGccam.Top - 4
        FGsaisies.Height = lbl1.Top - FGsaisies.Top - 4

        FGPerso.Width = ClientSize.Width - (14)
        FGccam.Width = ClientSize.Width - (14)
        FGsaisies.Width = ClientSize.Width - (14)


        ' The label column of each grid takes the width left over by its other columns.
        FGPerso.Columns.Item(0).Width = FGPerso.Width - FGPerso.Columns.Item(1).Width - 21
        FGccam.Columns.Item(0).Width = FGccam.Width - FGccam.Columns.Item(1).Width - FGccam.Columns.Item(2).Width - 5

        ' In FGsaisies the amount column sizes to its contents, the code column gets a quarter of
        ' the remaining width, and the label column fills what is left.
        FGsaisies.Columns.Item(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
        FGsaisies.Columns.Item(2).Width = (FGsaisies.Width - FGsaisies.Columns.Item(3).Width) / 4
        FGsaisies.Columns.Item(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub


    ''' <summary>
    ''' Writes width and height in twips and the tab as index + 1 into the ListeActes section of
    ''' tcecini. These are the keys that Load and PositionnerEcran read back. Example: index 2 is
    ''' stored as "3".
    ''' </summary>
    Private Sub ListeActes_FormClosed_func()
        Dim nom_section As String
        Dim sret As Integer
        Dim inte As String

        nom_section = Trim(Str(ImprimanteUtil._PixelsToTwipsX(Me.Width)))
        sret = declare32.WritePrivateProfileString("ListeActes", "width", nom_section, tcecini)

        nom_section = Trim(Str(ImprimanteUtil._PixelsToTwipsY(Me.Height)))
        sret = declare32.WritePrivateProfileString("ListeActes", "height", nom_section, tcecini)

        'select la dernière tab sélectionnée
        inte = Trim(Str(Tabstrip1.SelectedIndex + 1))
        sret = declare32.WritePrivateProfileString("ListeActes", "tabstrip", inte, tcecini)

    End Sub


    Private Sub ListeActes_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'sauvegarde de la taille et positon de la fenêtre
        ListeActes_FormClosed_func()
    End Sub

    ''' <summary>
    ''' The form is hidden before the modal dialog opens, so only the dialog is visible while it
    ''' runs.
    ''' </summary>
    Private Sub recupperso_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles recupperso.Click
        Me.Hide()
        Frecupperso.ShowDialog()
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Restores size and tab from the ini file and stacks FGccam and FGsaisies on FGPerso's
    ''' position. It then refills tbSaisie from the current invoice line and sums montanttbsaisie.
    ''' When an error position is recorded, the text from that position on is moved into the search
    ''' box. Any runtime error jumps to L0, which clears the search box.
    ''' </summary>
    Private Sub PositionnerEcran()
        Dim code As String

        'définition de la taille et position de la fenêtre
        Me.Width = Teleservices.ImprimanteUtil._TwipsToPixelsX(GetPrivateProfileInt("ListeActes", "width", MIN_WIDTH, tcecini))
        Me.Height = Teleservices.ImprimanteUtil._TwipsToPixelsY(GetPrivateProfileInt("ListeActes", "height", MIN_HEIGHT, tcecini))

        'select la dernière tab sélectionnée
        Dim onglet As Short
        onglet = CShort(GetPrivateProfileInt("ListeActes", "tabstrip", 1, tcecini))
        ' Only the stored values 1 and 2 change the tab here, selecting index 0 or 1.
        If onglet >= 0 And onglet <= 2 Then
            Tabstrip1.SelectedIndex = onglet - 1
        End If

        FGccam.Top = FGPerso.Top
        FGccam.Left = FGPerso.Left

        FGsaisies.Top = FGPerso.Top
        FGsaisies.Left = FGPerso.Left


        ' Column 0 holds the hidden id. Its narrowest width (a grid's column takes none below its
        ' MinimumWidth) keeps it available to the code without showing it.
        FGccam.Columns(0).Width = FGccam.Columns(0).MinimumWidth
        FGsaisies.Columns(0).Width = FGsaisies.Columns(0).MinimumWidth

        ' The later call to ListeActes_Resize sets this column to Fill, so this width only applies
        ' until then.
        FGsaisies.Columns(1).Width = FGsaisies.Width - 2

        FGPerso.Columns.Item(0).Width = 83

        FGccam.Columns.Item(1).Width = 73
        FGccam.Columns.Item(2).Width = 73
        FGccam.Columns.Item(2).CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight


        ListeActes_Resize(Me, New System.EventArgs)

        On Error GoTo L0

        tbSaisie.Text = saisiefse(pfds.ligec).prestasaisie

        montanttbsaisie = 0

        If saisiefse(pfds.ligec).prestasaisie <> "" Then
            Dim i As Short
            ' prestfac has slots 0 to 201. Each slot indexes facfse.prest, and prestations with an
            ' empty code add nothing.
            For i = 0 To 201
                If facfse.prest(saisiefse(pfds.ligec).prestfac(i)).presta_Renamed <> "" Then
                    montanttbsaisie = montanttbsaisie + facfse.prest(saisiefse(pfds.ligec).prestfac(i)).montantpaye
                End If
            Next i
        End If

        'remet le dimentionnement initial
        If tbSaisie.Text = "" Then
            ReDim structures_publiques_librairie.SP_PrixPresta(0)
            ReDim structures_publiques_librairie.SP_TposErr(0)
        End If

        ' A posdeb above 0 marks where checking failed. posfin is passed to Mid as a length.
        ' Example: "C+XYZ" with posdeb 3 and posfin 3 puts "XYZ" in tbRecherche and leaves "C+" in
        ' tbSaisie, which becomes "C" after the loop below.
        If structures_publiques_librairie.SP_TposErr(0).posdeb > 0 Then
            tbRecherche.Text = Mid(saisiefse(pfds.ligec).prestasaisie, structures_publiques_librairie.SP_TposErr(0).posdeb, structures_publiques_librairie.SP_TposErr(0).posfin)
            tbSaisie.Text = Microsoft.VisualBasic.Left(tbSaisie.Text, structures_publiques_librairie.SP_TposErr(0).posdeb - 1)
        End If

        ' Trailing "+" signs are removed so that the next pick appended by SelectionnerActe does
        ' not produce "++".
        While Microsoft.VisualBasic.Right(tbSaisie.Text, 1) = "+"
            tbSaisie.Text = Microsoft.VisualBasic.Left(tbSaisie.Text, Len(tbSaisie.Text) - 1)
        End While

        Exit Sub 'On Error GoTo
L0:

        tbRecherche.Text = ""
    End Sub

    ''' <summary>
    ''' Not wired with Handles here. It only moves focus to the search box, and any error is
    ''' ignored.
    ''' </summary>
    Private Sub TabStrip1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error Resume Next
        tbRecherche.Focus()
    End Sub

    Private Sub tbRecherche_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles tbRecherche.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 leaves the modifier bits: 1 for Shift, 2 for Control, 4 for
        ' Alt. So 4 means Alt alone.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo L0
        Dim FGencours As New Fisigrille.Fisigrille

        If Tabstrip1.SelectedIndex = 0 Then
            FGencours = FGPerso
        Else
            If Tabstrip1.SelectedIndex = 1 Then
                FGencours = FGccam
            Else
                FGencours = FGsaisies
            End If

        End If

        ' Alt+P, Alt+C and Alt+S select the first, second and third tab.
        If KeyCode = System.Windows.Forms.Keys.P And Shift = 4 Then 'P et alt
            Tabstrip1.SelectedIndex = 0 'passage sur page actes personnels
        Else
            If KeyCode = System.Windows.Forms.Keys.C And Shift = 4 Then 'P et alt
                Tabstrip1.SelectedIndex = 1 'passage sur page actes CCAM
            Else
                If KeyCode = System.Windows.Forms.Keys.S And Shift = 4 Then 'P et alt
                    Tabstrip1.SelectedIndex = 2 'passage sur page saisies enregistrees
                End If
            End If
        End If

        ' Enter picks the selected row in the visible grid: an act on the first two tabs, a saved
        ' entry otherwise. Passing 2 acts as a non-left click, which commits and closes. Any other
        ' key arms Timer1 for the incremental search.
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            If Tabstrip1.SelectedIndex = 0 Then
                SelectionnerActe(2)
            Else
                If Tabstrip1.SelectedIndex = 1 Then
                    SelectionnerActe(2)
                Else
                    SelectionnerSaisie(2)
                End If
            End If
        Else
            Timer1.Enabled = True 'Démarre ou redémarre le compteur
        End If

        Exit Sub 'On Error GoTo
L0:


    End Sub

    Private Sub tbRecherche_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles tbRecherche.KeyPress
        ' Each typed character is upper-cased before it reaches the box. Example: "k" arrives as
        ' "K". A character code of 0 is swallowed.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        KeyAscii = Asc(UCase(Chr(KeyAscii)))
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' On the first and last tabs, Command1 stays enabled for its own action and deletion is off.
    ''' On the list tabs, saving is offered only when tbSaisie still equals saisie_origine, no saved
    ''' entry has been picked, and the text is not blank. Example: opened with "C+K" and untouched
    ''' gives an enabled "Enregistrer". Any pick changes the text and gives a disabled "Modifier".
    ''' </summary>
    Private Sub ActiverBouton()
        'enregistrement d'une nouvelle saisie
        If Tabstrip1.SelectedIndex = 0 Or Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1 Then
            Command1.Enabled = True
            Command4.Enabled = False
        Else
            If Me.tbSaisie.Text = saisie_origine And Not enregistrementimpossible Then
                'enregistrement possible
                Command1.Text = "Enregistrer cette saisie"
                If Trim(tbSaisie.Text) <> "" Then
                    Command1.Enabled = True
                Else
                    Command1.Enabled = False
                End If
                Command4.Enabled = False
            Else
                Command1.Text = "Modifier cette saisie"
                Command1.Enabled = False
                Command4.Enabled = False
            End If
        End If
    End Sub

    Private Sub tbSaisie_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbSaisie.DoubleClick
        'impression totale de la facture
        If encoursagrement <> 0 Then
            Dim fin As Boolean
            fin = True
            DumpFacture(True, fin)
        End If

    End Sub

    ''' <summary>
    ''' Timer1 runs one tick per arming: the tick disables itself at the end, so each key press
    ''' gives at most one search. The search grid is FGPerso on the first tab in the old tariff mode
    ''' and FGsaisies otherwise. The first row whose title starts with the typed text, ignoring
    ''' case, becomes the current row, and lblentree shows a match. Example: "CS" stops on the first
    ''' row starting with "CS".
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Dim i As Short
        Dim FG As New Fisigrille.Fisigrille

        ' The newTarifsPersos key in section "general" switches to the newer mode when it is 1. In
        ' that mode the saved entries grid also serves the first tab.
        Dim newTarifPerson = GetPrivateProfileInt("general", "newTarifsPersos", 0, CStr(tcecini)) = 1

        Dim libel As String = ""
        If Tabstrip1.SelectedIndex = 0 And Not newTarifPerson Then
            FG = FGPerso
            If listeLibellesActeNGAP.Count > 0 Then
                ' i is still 0 here, so libel holds the code of the first row only.
                libel = listeLibellesActeNGAP(i)
            End If
        Else
            FG = FGsaisies
            If FG.Rows.Count > 0 Then
                libel = FG.Rows(i).Cells(1).Value
            End If
        End If

        tbRecherche.Text = Trim(tbRecherche.Text)
        If tbRecherche.Text <> "" Then 'rajout chrono
            ' An unchanged text is not searched again. Changing tab resets old so the next tick
            ' searches the new grid.
            If tbRecherche.Text <> old Then
                lblentree.Visible = False

                For i = 0 To FG.Rows.Count() - 1

                    If UCase(Microsoft.VisualBasic.Left(libel, Len(tbRecherche.Text))) = UCase(tbRecherche.Text) Then
                        FG.CurrentCell = FG.Item(1, i)
                        lblentree.Visible = True

                        Exit For
                    Else
                        Dim titreSaisie = ""
                        ' The title is in column 1 for saved entries and in column 0 ("code :
                        ' libellé") for personal tariffs.
                        If Tabstrip1.SelectedIndex > 0 Or newTarifPerson Then
                            titreSaisie = CStr(FG.Rows(i).Cells(1).Value)
                        Else
                            titreSaisie = CStr(FG.Rows(i).Cells(0).Value)
                        End If

                        If UCase(Microsoft.VisualBasic.Left(titreSaisie, Len(tbRecherche.Text))) = UCase(tbRecherche.Text) Then
                            FG.CurrentCell = FG.Item(1, i)
                            lblentree.Visible = True
                            Exit For
                        End If

                    End If
                Next i
            End If
        End If
        old = tbRecherche.Text
        Timer1.Enabled = False 'Arrête le compteur
    End Sub

    ''' <summary>
    ''' Appends the code of the selected row to tbSaisie, joined by "+". Example: "C" followed by a
    ''' pick of "K" gives "C+K". On the CCAM tab the pick also adds an SP_PrixPresta entry. A middle
    ''' click hides the form at once, and any button other than Left writes the text to the invoice
    ''' line and hides the form.
    ''' </summary>
    Private Sub SelectionnerActe(ByVal Button As System.Windows.Forms.MouseButtons)
        Dim FG As New Fisigrille.Fisigrille

        Dim libel As String = ""
        Dim newTarifPerson = GetPrivateProfileInt("general", "newTarifsPersos", 0, CStr(tcecini)) = 1

        If Tabstrip1.SelectedIndex = 0 And Not newTarifPerson Then
            FG = FGPerso
            ' On the personal tariffs grid the bare code comes from the parallel list, because the
            ' cell holds "code : libellé".
            libel = listeLibellesActeNGAP(FG.SelectedRows(0).Index)

        ElseIf Tabstrip1.SelectedIndex = 1 Or newTarifPerson Then
            FG = FGccam
            If FG.Rows.Count > 0 Then
                libel = CStr(FG.Rows(FG.SelectedRows(0).Index).Cells(1).Value)
            End If
        Else
            FG = FGsaisies
            If FG.Rows.Count > 0 Then
                libel = CStr(FG.Rows(FG.SelectedRows(0).Index).Cells(0).Value)
            End If
        End If

        'Force la fermeture avec un click Centrale
        If Button = MouseButtons.Middle Then
            Me.Visible = False
        End If

        If tbSaisie.Text = "" Then
            tbSaisie.Text = libel
        Else
            tbSaisie.Text = tbSaisie.Text & "+" & libel
        End If

        If Tabstrip1.SelectedIndex = 1 Then
            Dim wInd As Short
            Dim lib8 As String
            Dim prix8 As Double
            '-----------------------------------------------------------*/
            wInd = UBound(SP_PrixPresta) 'tjs unicaste!
            lib8 = FG.Rows(FG.SelectedRows(0).Index).Cells(1).Value
            ' After the decimal comma is turned into a point, Val reads only the leading number.
            ' Example: "25.00 € (= )" gives 25.
            prix8 = Val(MontantVirgule2Point(FG.Rows(FG.SelectedRows(0).Index).Cells(2).Value))
            '-----------------------------------------------------------*/
            ReDim Preserve SP_PrixPresta(wInd + 1)
            SP_PrixPresta(wInd + 1).presta_Renamed = lib8
            Dim datesaisie As Date = saisiefse(pfds.ligec).datesaisie
            ' The grid price is kept when the act is unknown at the line date or when it differs
            ' from the CCAM price. A price equal to the CCAM one is stored as 0.
            If Not interface_entree_CCAM.CCAM_ActeExiste(datesaisie, lib8) Or (interface_entree_CCAM.CCAM_ActeExiste(datesaisie, lib8) And CDbl(interface_entree_CCAM.CCAM_RecupMontant(lib8, Defaut_Activite, Defaut_Phase, datesaisie, False)) <> prix8) Then
                SP_PrixPresta(wInd + 1).prix = prix8
            Else
                SP_PrixPresta(wInd + 1).prix = 0
            End If
        End If

        If Button <> MouseButtons.Left Then
            saisiefse(pfds.ligec).prestasaisie = tbSaisie.Text
            Me.Visible = False
        End If

        ActiverBouton()
    End Sub

    ''' <summary>
    ''' Clears SP_PrixPresta, then unlinks the invoice line from its prestations unless its text is
    ''' longer than one character and ends with "+". Unlinking blanks each linked facfse.prest code
    ''' and zeroes all 202 prestfac slots. The selected saved entry's id (0 when column 0 is not
    ''' numeric) is then applied to the current line, together with the state of the CASAME box.
    ''' Example: "C+" is kept; "C+K" is cleared first.
    ''' </summary>
    Private Sub RecupererSaisie()

        Dim pointeur As Integer
        pointeur = 0
        ReDim SP_PrixPresta(0)

        If saisiefse(pfds.ligec).prestasaisie.Length > 1 Then
            If Microsoft.VisualBasic.Right(saisiefse(pfds.ligec).prestasaisie, 1) = "+" Then
            Else
                'FERMETURE ET SAUVEGARDE DE LA SAISIE DANS LA BASE CCAM!!!

                saisiefse(pfds.ligec).prestasaisie = ""
                For pointeur = 0 To 201
                    If saisiefse(pfds.ligec).prestfac(pointeur) <> 0 Then
                        facfse.prest(saisiefse(pfds.ligec).prestfac(pointeur)).presta_Renamed = ""
                    End If
                    saisiefse(pfds.ligec).prestfac(pointeur) = 0
                Next pointeur
            End If
        Else
            'FERMETURE ET SAUVEGARDE DE LA SAISIE DANS LA BASE CCAM!!!
            saisiefse(pfds.ligec).prestasaisie = ""
            For pointeur = 0 To 201
                If saisiefse(pfds.ligec).prestfac(pointeur) <> 0 Then
                    facfse.prest(saisiefse(pfds.ligec).prestfac(pointeur)).presta_Renamed = ""
                End If
                saisiefse(pfds.ligec).prestfac(pointeur) = 0
            Next pointeur
        End If

        ' Without a selection the line is left cleared and no entry is applied.
        If FGsaisies.SelectedCells.Count = 0 Then Exit Sub

        Dim idSaisie As Integer

        If Not IsNumeric(FGsaisies.Rows.Item(FGsaisies.SelectedCells(0).RowIndex).Cells(0).Value) Then
            idSaisie = 0
        Else
            idSaisie = CInt(FGsaisies.Rows.Item(FGsaisies.SelectedCells(0).RowIndex).Cells(0).Value)
        End If

        miseAJourPrestationSaisiesLigne(idSaisie, pfds.ligec, Formsoin.FormSoin_Instance.CASAME.Checked)

    End Sub

    Private Sub EnregistrerSaisie()
        If tbSaisie.Text = "" Then Command4.Enabled = False : Command1.Enabled = False : Exit Sub
        Dim result As String
        Dim gsaisie As String = tbSaisie.Text

        If Tabstrip1.SelectedTab.Tag = 2 Then
            Dim valRetour = False
            gsaisie = CCAMmod.CCAM_RecupLibelle(valRetour, gsaisie)


        End If

        result = myInputBox.InputBox("Veuillez entrer une description de cette saisie :", "Enregistrement d'une saisie", gsaisie)

        ' An empty reply, including a cancelled prompt, saves nothing.
        If result = "" Then Exit Sub

        Dim idSaisie As Integer = ajouterSaisiePraticien(result)

        Dim tabsSaisie() As String
        tabsSaisie = Split(tbSaisie.Text, "+")

        Dim ind As Short
        For ind = 0 To UBound(tabsSaisie)
            ajouterSaisieLigne(pfds.ligec, ind, idSaisie, tabsSaisie(ind))
        Next

        ' The list is reloaded and the screen is repositioned, which refills tbSaisie from the
        ' invoice line and resets the button state.
        ChargerSaisiesEnregistrees()

        PositionnerEcran()
        ActiverBouton()
    End Sub

    Private Sub fgperso_Enter(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The single click that comes before a double click has already appended the code. The double
    ''' click only commits the text to the invoice line and hides the form.
    ''' </summary>
    Private Sub FGPerso_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles FGPerso.CellMouseDoubleClick
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            saisiefse(pfds.ligec).prestasaisie = tbSaisie.Text
            Me.Visible = False
        End If
    End Sub

    Private Sub FGPerso_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles FGPerso.CellMouseClick
        ' The row is selected explicitly because SelectionnerActe reads SelectedRows(0).
        FGPerso.Rows(e.RowIndex).Selected = True
        SelectionnerActe(e.Button)
    End Sub

    Private Sub FGPerso_MouseDown(sender As Object, e As MouseEventArgs) Handles FGPerso.MouseDown
    End Sub

    Private Sub FGccam_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles FGccam.CellMouseDoubleClick
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            saisiefse(pfds.ligec).prestasaisie = tbSaisie.Text
            Me.Visible = False
        End If
    End Sub

    Private Sub FGccam_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles FGccam.CellMouseClick
        FGccam.Rows(e.RowIndex).Selected = True
        SelectionnerActe(e.Button)
    End Sub

    ''' <summary>
    ''' A left double click opens the modification dialog for the entry's id and reloads the list
    ''' once the dialog closes.
    ''' </summary>
    Private Sub FGsaisies_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles FGsaisies.CellMouseDoubleClick
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If FGsaisies.SelectedCells.Count > 0 Then
                Dim frmMod As New FrmModificationSaisie
                frmMod.indexSaisie = CInt(FGsaisies.Rows(FGsaisies.SelectedCells(0).RowIndex).Cells(0).Value)
                frmMod.TopMost = True
                frmMod.ShowDialog()
                ChargerSaisiesEnregistrees()
            End If
        End If
    End Sub

    Private Sub FGsaisies_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles FGsaisies.CellMouseClick
        ' Header clicks have row index -1 and are ignored.
        If e.RowIndex = -1 Then Exit Sub
        FGsaisies.Rows(e.RowIndex).Selected = True
        SelectionnerSaisie(e.Button)

        ' Runs after SelectionnerSaisie, so both buttons end up enabled whatever ActiverBouton
        ' decided.
        Command4.Enabled = True
        Command1.Enabled = True
    End Sub


    ''' <summary>
    ''' Adapts the screen to the selected tab, and depends on the "+" tab always being last. Other
    ''' tabs reload their list's entries and show the search box, tbSaisie and the mouse hints. The
    ''' "+" tab shows the list controls centred under recupperso. In the newTarifsPersos mode
    ''' FGPerso stays hidden and FGsaisies, sorted by code, serves every tab but the last. FGccam is
    ''' always hidden here.
    ''' </summary>
    Private Sub Tabstrip1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tabstrip1.Click

        If Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1 Then
            ChargerSaisiesEnregistrees()
        Else

        End If

        Label1.Visible = Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1
        tbRecherche.Visible = Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1
        lblentree.Visible = Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1
        ' IIf returns Object and evaluates both branches, hence the ToString. The three hints
        ' describe the mouse buttons or the list actions, depending on the tab.
        lbl1.Text = IIf(Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1, "Bouton droit : Sélectionner et Valider", "Créer : saisir le nom de la liste dans la liste déroulante").ToString()
        lbl2.Text = IIf(Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1, "Bouton gauche : Sélectionner", "Modifier : saisir le numéro de la liste suivi d'un tiret ('-'), suivi du nouveau nom").ToString()
        lbl3.Text = IIf(Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1, "Bouton roulette : Annuler", "Supprimer : sélectionner la liste à supprimer").ToString()

        lblGras(0)

        ' recupperso sits at 5800 twips on ordinary tabs and is centred on the form in the "+"
        ' tab. The label, combo box and the three list buttons are laid out below it.
        recupperso.Left = ImprimanteUtil._TwipsToPixelsX(CDbl(IIf(Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1, 5800, ((ImprimanteUtil._PixelsToTwipsX(Me.Width) / 2) - (ImprimanteUtil._PixelsToTwipsX(recupperso.Width) / 2)))))
        recupperso.Visible = Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1

        lbl4.Left = recupperso.Left + 30
        lbl4.Top = recupperso.Bottom + 20
        lbl4.Visible = Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1
        cbListe.Left = recupperso.Left
        cbListe.Top = lbl4.Bottom + 5
        cbListe.Visible = Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1


        modifListe.Left = recupperso.Left + recupperso.Width / 2 - modifListe.Width / 2
        modifListe.Top = cbListe.Bottom + 10
        modifListe.Visible = Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1
        nvliste.Left = modifListe.Left - 10 - nvliste.Width
        nvliste.Top = cbListe.Bottom + 10
        nvliste.Visible = Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1
        supprListe.Left = modifListe.Right + 10
        supprListe.Top = cbListe.Bottom + 10
        supprListe.Visible = Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1

        tbSaisie.Visible = Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1

        If GetPrivateProfileInt("general", "newTarifsPersos", 0, CStr(tcecini)) = 1 Then
            FGPerso.Visible = False
        Else
            FGPerso.Visible = Tabstrip1.SelectedIndex = 0
        End If
        FGccam.Visible = False

        If GetPrivateProfileInt("general", "newTarifsPersos", 0, CStr(tcecini)) = 1 Then

            FGsaisies.Visible = Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1
            FGsaisies.Sort(FGsaisies.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
        Else
            FGsaisies.Visible = Tabstrip1.SelectedIndex <> 0 And Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1
        End If

        Command1.Visible = Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1
        If GetPrivateProfileInt("general", "newTarifsPersos", 0, CStr(tcecini)) = 1 Then
            Command4.Visible = Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1
        Else
            Command4.Visible = Tabstrip1.SelectedIndex <> 0 And Tabstrip1.SelectedIndex <> Tabstrip1.TabCount - 1
        End If

        Command1.Text = IIf(Tabstrip1.SelectedIndex <> 0, "&Enregistrer cette saisie", "Paramétrer la &Liste").ToString()

        lbl4.Visible = Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1
        cbListe.Visible = Tabstrip1.SelectedIndex = Tabstrip1.TabCount - 1

        ActiverBouton()

        ' Clearing old makes the next tick search again, even when the search text has not
        ' changed.
        old = ""
        Timer1.Enabled = True
    End Sub


    Private Sub FGsaisies_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles FGsaisies.CellContentClick

    End Sub

    Private Sub tbRecherche_TextChanged(sender As Object, e As EventArgs) Handles tbRecherche.TextChanged
    End Sub

    ''' <summary>
    ''' Adds a CCAM_Liste row named after the combo box text. Empty text and "+" are refused by
    ''' bolding the creation hint. The query only supplies an updatable recordset on CCAM_Liste for
    ''' AddNew. After adding, the tabs are rebuilt so the new list appears before "+".
    ''' </summary>
    Private Sub nvliste_Click(sender As Object, e As EventArgs) Handles nvliste.Click
        If cbListe.Text.Length > 0 And cbListe.Text <> "+" Then
            Dim r As DAO.Recordset = CCAM_db.OpenRecordset("SELECT * from CCAM_Liste where id = 0")
            r.AddNew()
            r.Fields("libelle").Value = cbListe.Text

            r.Update()
            r.Close()

            chargerListes()
            lblGras(0)
        Else
            lblGras(1)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every tab from CCAM_Liste, one per row, titled with its libellé and with its id as
    ''' Tag, which ChargerSaisiesEnregistrees filters on. Only lists with an id above 1 go into the
    ''' combo box as "id - libellé", so only those can be renamed or deleted from there. The "+" tab
    ''' is appended last, which every TabCount - 1 test relies on.
    ''' </summary>
    Private Sub chargerListes()
        Dim r As DAO.Recordset = CCAM_db.OpenRecordset("Select distinct CCAM_Liste.id as id, CCAM_Liste.libelle as libelle from CCAM_Liste")
        Tabstrip1.TabPages.Clear()
        cbListe.Items.Clear()
        cbListe.Text = ""

        Dim pc As New TabPage("Actes Personnels")
        If Not r.EOF Then
            r.MoveFirst()
            Do
                pc = New TabPage(CStr(r.Fields("libelle").Value()))
                pc.Tag = r.Fields("id").Value
                Tabstrip1.TabPages.Add(pc)
                If pc.Tag > 1 Then
                    cbListe.Items.Add(pc.Tag & " - " & r.Fields("libelle").Value())
                End If
                r.MoveNext()
            Loop Until r.EOF
        End If
        r.Close()
        Tabstrip1.TabPages.Add("+")
    End Sub

    ''' <summary>
    ''' Deletes the list whose id starts the selected item, for example "3 - Dermato" gives 3, after
    ''' a Yes confirmation. It then deletes every CCAM_Saisie row of that list and the
    ''' CCAM_SaisieLigne rows of the collected ids. Without a selection, the deletion hint is
    ''' bolded.
    ''' </summary>
    Private Sub supprListe_Click(sender As Object, e As EventArgs) Handles supprListe.Click
        If cbListe.SelectedIndex > -1 Then
            Dim idSaisieList As New List(Of Integer)

            Dim r As DAO.Recordset = CCAM_db.OpenRecordset("SELECT * from CCAM_Liste where id = " & Integer.Parse(cbListe.SelectedItem.ToString().Split(New Char() {"-"c})(0).Trim))
            If Not r.EOF Then
                If MsgBox("Supprimer la liste comprend également la suppression des tarifs personnels associés. " _
                       & "Confirmez-vous cette suppression ? ", vbYesNo) = vbYes Then
                    r.MoveFirst()
                    r.Delete()
                    r.Close()

                    'Suppression des tarifs associés

                    r = CCAM_db.OpenRecordset("SELECT * from CCAM_Saisie where idliste = " & Integer.Parse(cbListe.SelectedItem.ToString().Split(New Char() {"-"c})(0).Trim))
                    If Not r.EOF Then
                        r.MoveFirst()
                        Do
                            ' The id is read before Delete so that the lines of each deleted entry
                            ' can be found afterwards.
                            idSaisieList.Add(r.Fields("id").Value())
                            r.Delete()
                            r.MoveNext()
                        Loop Until r.EOF
                        r.Close()

                        ' This query runs only when at least one entry was found, so the IN list
                        ' is never empty. Example: ids 4 and 7 give "in ( 4,7)".
                        r = CCAM_db.OpenRecordset("SELECT * from CCAM_SaisieLigne where idsaisie in ( " & String.Join(",", idSaisieList) & ")")
                        If Not r.EOF Then
                            r.MoveFirst()
                            Do
                                r.Delete()
                                r.MoveNext()
                            Loop Until r.EOF
                        End If
                    End If

                    r.Close()
                Else
                    r.Close()
                End If
                chargerListes()
                lblGras(0)
            Else
                r.Close()
            End If
        Else
            lblGras(3)
        End If
    End Sub

    ''' <summary>
    ''' Expects "id-new name". The split stops at the first hyphen, so "3-Petite-chirurgie" renames
    ''' list 3 to "Petite-chirurgie". A non-numeric id or an unknown id changes nothing and leaves
    ''' the rename hint in bold.
    ''' </summary>
    Private Sub modifListe_Click(sender As Object, e As EventArgs) Handles modifListe.Click
        lblGras(2)
        If cbListe.Text.Contains("-") Then
            Dim res() As String = cbListe.Text.Split("-".ToCharArray, 2)
            Dim litem As Integer
            If Integer.TryParse(res(0).Trim, litem) Then
                Dim r As DAO.Recordset = CCAM_db.OpenRecordset("SELECT * from CCAM_Liste where id = " & litem)
                If Not r.EOF Then
                    r.MoveFirst()
                    r.Edit()
                    r.Fields("libelle").Value = res(1).Trim()

                    r.Update()
                    chargerListes()
                    lblGras(0)
                End If
                r.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' 0 resets all three hints to regular; 1, 2 and 3 bold lbl1, lbl2 or lbl3 respectively to
    ''' point at the relevant instruction. New Font objects are created on each call.
    ''' </summary>
    Private Sub lblGras(lblNum As Integer)
        Select Case lblNum
            Case 0
                lbl1.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                lbl2.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                lbl3.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
            Case 1
                lbl1.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                lbl2.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                lbl3.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
            Case 2
                lbl1.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                lbl2.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
                lbl3.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
            Case 3
                lbl1.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                lbl2.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
                lbl3.Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        End Select
    End Sub

    ''' <summary>
    ''' Every show starts a fresh editing session: saving allowed again, and the text refilled from
    ''' the invoice line by PositionnerEcran and captured as the origin. Hiding saves size and tab
    ''' to the ini file.
    ''' </summary>
    Private Sub ListeActes_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            enregistrementimpossible = False
            tbSaisie.Text = ""
            PositionnerEcran()
            saisie_origine = tbSaisie.Text
            ActiverBouton()
        Else
            ListeActes_FormClosed_func()
        End If
    End Sub
End Class
