' Handles events on the detail form: the RE and SC row fields, the rmo and tauxrccam row controls,
' the context menu of the search grid Listrech, the search box selCCAM with its delayed search,
' the two scrollbars, and the creation of NGAP input rows. Typing in selCCAM restarts
' TimerRechCCAM, and its tick reloads the list through RECH_ChargerListeRecherche. The
' Affichage_EC and Affichage_STOP flags are shared between that tick and the text-change handler.
' Row handlers turn the visible row index into a data index using detpremlig or indexWork.
' NGAP_GenererChampsSaisie keeps nbLignesSaisieNGAP and nbMaxLignesSaisieNGAP in step with the
' control arrays it loads and shows.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM_Library
Imports Teleservices

Partial Friend Class frmdetailCCAM
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Restarted by every text change in selCCAM, so it ticks only after typing has paused for one
	''' interval.
	''' </summary>
	Public WithEvents TimerRechCCAM As System.Windows.Forms.Timer
	''' <summary>
	''' When option 3 is checked, deleting a personal act reloads the whole list instead of only
	''' clearing the row mark.
	''' </summary>
	Public WithEvents Optionrccam As VB6.RadioButtonArray
	''' <summary>
	''' One button per NGAP input row. It is loaded, placed and shown together with the other row
	''' arrays in NGAP_GenererChampsSaisie.
	''' </summary>
	Public WithEvents PlusNGAP As VB6.ButtonArray
	
	''' <summary>
	''' The typed key is upper-cased. If it equals PLUS, the choice list opens for this row, using
	''' the code in ccam(Index) and the activity in act(Index), and the key is swallowed.
	''' </summary>
	Private Sub RE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RE.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = RE.GetIndex(eventSender)
        ' Upper-casing first means the PLUS test and the character that gets inserted both see the
        ' upper-case form, so typing "a" inserts "A".
        KeyAscii = Asc(VB.UCase(Chr(KeyAscii)))
		
		If KeyAscii = PLUS Then
            DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, RE(Index), Index, False)
            ' A zero key code, together with Handled below, keeps the plus sign out of the field.
            KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
	End Sub
	
	''' <summary>
	''' Leaving the field always hides the choice list, whatever row it came from.
	''' </summary>
	Private Sub RE_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RE.Leave
		Dim Index As Short = RE.GetIndex(eventSender)
		DET_CacherListeChoix()
	End Sub
    ''' <summary>
    ''' Opens a modal, read-only CCAMdetail for the act on the row of the first selected cell.
    ''' Nothing happens if initialiserCCAM returns False. The reference date comes from datprest(0),
    ''' so CDate throws if that text is not a date.
    ''' </summary>
    Public Sub RECH_mnuActe_AffichageDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RECH_mnuActe_AffichageDetail.Click
        With Listrech
            If interface_entree_CCAM.initialiserCCAM() Then
                interface_entree_CCAM.indexerCCAM(False, False)
                Dim detailacte As New CCAMdetail
                detailacte.CCAM_TcsoinIni = structures_publiques_generales.tcecini
                ' Column 3 holds the act code and column 8 holds its value; every menu handler in
                ' this file reads these two cells.
                detailacte.CCAM_CodeActe = .Rows(.SelectedCells(0).RowIndex).Cells.Item(3).Value
                detailacte.CCAM_bAvecModification = False
                detailacte.CCAM_DefautCodeActivite = Defaut_Activite
                detailacte.CCAM_DefautCodePhase = Defaut_Phase
                detailacte.CCAM_DefautNoCaisseExecutant = Interface_entree_cps.getCaisseExecutant()
                detailacte.CCAM_DateReference = CDate(datprest(0).Text)
                detailacte.ShowDialog()
                detailacte = Nothing
            End If
        End With
    End Sub
	''' <summary>
	''' Adds the selected act to the invoice. If the act exists at the prestation date, it is added
	''' as a normal act. If it exists only outside the referential, it is added with the
	''' out-of-referential flag. If it exists in neither, a message is shown and nothing is added.
	''' </summary>
	Public Sub RECH_mnuActe_AjouterFacture_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RECH_mnuActe_AjouterFacture.Click
        With Listrech
            Dim Code As String = .Rows(.SelectedCells(0).RowIndex).Cells.Item(3).Value
            Dim Cote As Decimal = .Rows(.SelectedCells(0).RowIndex).Cells.Item(8).Value
            Dim Index As Integer = 1
            Dim b_acteHorsRef As Boolean = False
            ' Trace: exists at the date → flag stays False and the next test passes. Missing at
            ' the date but found outside the referential → flag True. Missing in both → flag
            ' False, and the next test stops the add.
            If Not interface_entree_CCAM.CCAM_ActeExiste(CDate(datprest(0).Text), Code) And interface_entree_CCAM.CCAM_ActeExisteHorsReferentiel(Code) Then
                b_acteHorsRef = True
            End If

            If Not b_acteHorsRef And Not interface_entree_CCAM.CCAM_ActeExiste(CDate(datprest(0).Text), Code) Then
                MsgBox("Ajout impossible : cet acte n'existe pas dans le référentiel CCAM au " & datprest(0).Text, VB.MsgBoxStyle.Exclamation, "TransCAM")
                Exit Sub
            End If

            ' Only for the first line, when both the NGAP count and the CCAM count are zero, the
            ' ald checkbox is copied from Check2 on the care form.
            If structures_publiques_librairie.wmaxlign = 0 Then
                If structures_publiques_librairie.wmaxLignCCAM = 0 Then
                    If Formsoin.FormSoin_Instance.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                        ald.Checked = True
                    Else
                        ald.Checked = False
                    End If
                End If
            End If

            ' The base and rate parameters are set before the add call, so the new line is
            ' computed with them.
            set_parametres_calcul_base_taux_remb()

            ' The add receives Index, set to 1, plus the CASAME and Option2 states. On success,
            ' the scrollbar is updated and the detail is redrawn from Index.
            If interface_entree_vitale.DETCCAM_AjouterPrestationManuel(Index, datprest(0).Text, Formsoin.FormSoin_Instance.CASAME.CheckState = System.Windows.Forms.CheckState.Checked, Option2.Checked, Code, Cote, Defaut_Activite, Defaut_Phase, b_acteHorsRef) = True Then
                Dim iWait As Short
                DETCCAM_AfficherScrollbar()
                ' 101 DoEvents passes let pending scrollbar and repaint messages run before the
                ' detail is redrawn.
                For iWait = 0 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next iWait
                DETCCAM_AffichageDetail(Index)
            End If
        End With
    End Sub
	
	
	''' <summary>
	''' Adds the selected act to the personal acts. The row is then marked with "+" in column 1 on a
	''' light green background.
	''' </summary>
	Public Sub RECH_mnuActe_AjouterPerso_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RECH_mnuActe_AjouterPerso.Click
        With Listrech
            Dim Code As String = .Rows(.SelectedCells(0).RowIndex).Cells.Item(3).Value
            Dim Cote As Decimal = .Rows(.SelectedCells(0).RowIndex).Cells.Item(8).Value
            interface_entree_CCAM.ajouterAuxActesPersonnels(Code, Cote, Defaut_Activite, Defaut_Phase)
            .Rows(.SelectedCells(0).RowIndex).Cells.Item(1).Value = "+"
            .Rows(.SelectedCells(0).RowIndex).Cells.Item(1).Style.BackColor = System.Drawing.ColorTranslator.FromOle(VERTCLAIR)
        End With
    End Sub
	
	''' <summary>
	''' If the personal amount change is confirmed, the list is reloaded with this code, value,
	''' activity and phase.
	''' </summary>
	Public Sub RECH_mnuActe_ModifierMontant_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RECH_mnuActe_ModifierMontant.Click
        With Listrech
            Dim Code As String = .Rows(.SelectedCells(0).RowIndex).Cells.Item(3).Value
            Dim Cote As Decimal = .Rows(.SelectedCells(0).RowIndex).Cells.Item(8).Value
            If interface_entree_tarifs.modifierMontantPersonnelActe(CDate(datprest(0).Text), Code, Cote, Defaut_Activite, Defaut_Phase) Then
                RECH_ChargerListeRecherche(Code, Cote, Defaut_Activite, Defaut_Phase)
            End If
        End With
    End Sub
	
	''' <summary>
	''' Deletes the selected act from the personal acts. The list is reloaded only on success.
	''' </summary>
	Public Sub RECH_mnuActe_SupprimerPerso_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RECH_mnuActe_SupprimerPerso.Click
        With Listrech
            Dim Code As String = .Rows(.SelectedCells(0).RowIndex).Cells.Item(3).Value
            Dim Cote As Decimal = .Rows(.SelectedCells(0).RowIndex).Cells.Item(8).Value
            If interface_entree_CCAM.supprimerDesActesPersonnels(Code, Cote, Defaut_Activite, Defaut_Phase) = True Then
                If Optionrccam(3).Checked Then
                    RECH_ChargerListeRecherche("", 0D, "", "")
                Else
                    .Text = ""
                    ' The "+" mark is cleared and the cell background is set to OLE colour 0,
                    ' which is black.
                    .Rows(.SelectedCells(0).RowIndex).Cells.Item(1).Value = ""
                    .Rows(.SelectedCells(0).RowIndex).Cells.Item(1).Style.BackColor = System.Drawing.ColorTranslator.FromOle(0)
                End If
            End If
        End With
    End Sub
	
	''' <summary>
	''' Stores "R" or an empty string in the line shown at this row. With detpremlig = 4, row 0 maps
	''' to wprest(5), because the offset is detpremlig + Index + 1.
	''' </summary>
	Private Sub rmo_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rmo.CheckStateChanged
		Dim Index As Short = rmo.GetIndex(eventSender)
        If rmo(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            Strfse.facfse.wprest(detpremlig + Index + 1).wrmo = "R"
        Else
            Strfse.facfse.wprest(detpremlig + Index + 1).wrmo = ""
        End If
    End Sub
	
	
	Private Sub SC_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SC.TextChanged
		Dim Index As Short = SC.GetIndex(eventSender)

        ' The visible row is mapped to the work index. With indexWork = 10, row 2 writes back
        ' entry 12.
        Dim Index_eff As Integer = indexWork + Index
        DETCCAM_MAJwork(Index, Index_eff, True, False)

	End Sub
	
	''' <summary>
	''' A click opens the same choice list that the plus key opens.
	''' </summary>
	Private Sub SC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SC.Click
		Dim Index As Short = SC.GetIndex(eventSender)
        DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, SC(Index), Index, False)
	End Sub
	
	Private Sub SC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SC.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = SC.GetIndex(eventSender)
        KeyAscii = Asc(VB.UCase(Chr(KeyAscii)))
		
		If KeyAscii = PLUS Then
            DET_AfficherListeChoix(ccam(Index).Text, act(Index).Text, SC(Index), Index, False)
            KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
	End Sub
	
	Private Sub SC_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SC.Leave
		Dim Index As Short = SC.GetIndex(eventSender)
		DET_CacherListeChoix()
	End Sub
	
	
	''' <summary>
	''' Stores the new first displayed NGAP line. The redraw reads it, and the rmo handler uses it
	''' to address wprest.
	''' </summary>
	Private Sub scrlbar_Change(ByVal newScrollValue As Integer)
		detpremlig = newScrollValue
        NGAP_AffichageDetail()
	End Sub
	
	
	Private Sub scrollbarCCAM_Change(ByVal newScrollValue As Integer)
		' Scroll changes are ignored while the CCAM detail is loading, so the detail is not
		' redrawn halfway through a load.
		If enChargementDetCCAM = True Then
			
		Else
			DETCCAM_AffichageDetail(newScrollValue)
		End If
	End Sub
	
	
	Private Sub selCCAM_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles selCCAM.TextChanged
		' While a list display is running, Affichage_STOP is raised and pending messages are
		' pumped before the timer restarts.
		If Affichage_EC = True Then
			Affichage_STOP = True
			System.Windows.Forms.Application.DoEvents()
		End If
		
		' Turning the timer off and then on restarts its interval, so the search waits for a pause
		' in typing.
		TimerRechCCAM.Enabled = False
		TimerRechCCAM.Enabled = True
	End Sub
	
	
	''' <summary>
	''' Upper-cases every character typed into the search box. Only a NUL character is marked as
	''' handled.
	''' </summary>
	Private Sub selCCAM_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles selCCAM.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        KeyAscii = Asc(VB.UCase(Chr(KeyAscii)))
		
		eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
	End Sub
	
	
	''' <summary>
	''' Forwards the key code to DETCCAM_Deplacement, which receives the whole tauxrccam array and
	''' the row index.
	''' </summary>
	Private Sub tauxrccam_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles tauxrccam.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = tauxrccam.GetIndex(eventSender)
        DETCCAM_Deplacement(tauxrccam, Index, KeyCode)
	End Sub
	
	''' <summary>
	''' Leaving a rate field writes the row back to the work entry at indexWork + Index, in the same
	''' way an SC text change does.
	''' </summary>
	Private Sub tauxrccam_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tauxrccam.Leave
		Dim Index As Short = tauxrccam.GetIndex(eventSender)

        Dim Index_eff As Integer = indexWork + Index

        DETCCAM_MAJwork(Index, Index_eff, True, False)
	End Sub
	
	
	Private Sub tauxremb_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tauxremb.DoubleClick
		Dim Index As Short = tauxremb.GetIndex(eventSender)
    End Sub
	
	
	Private Sub TimerRechCCAM_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerRechCCAM.Tick
		' The timer disables itself first, so each pause in typing produces a single reload.
		TimerRechCCAM.Enabled = False
		
		If bCCAM = True Then
			' Affichage_EC stays True for the whole reload, so typing during the reload raises
			' Affichage_STOP. Both flags are cleared afterwards.
			Affichage_EC = True
			System.Windows.Forms.Application.DoEvents()
			
			RECH_ChargerListeRecherche("", 0D, "", "")
			
			Affichage_EC = False
			Affichage_STOP = False
			System.Windows.Forms.Application.DoEvents()
		End If
	End Sub

    ''' <summary>
    ''' Sets the number of visible NGAP rows to nbChampsNGAP. Example: from 3 rows with a maximum of
    ''' 5, a request for 7 loads rows 5 and 6 and shows rows 0 to 6. A later request for 2 only
    ''' hides rows 2 to 6. A request for 4 after that reloads nothing and just shows rows 0 to 3
    ''' again.
    ''' </summary>
    Public Sub NGAP_GenererChampsSaisie(ByRef nbChampsNGAP As Integer)
        Dim i As Integer
        Dim j As Integer

        If nbChampsNGAP = nbLignesSaisieNGAP Then
            Exit Sub
        ElseIf nbChampsNGAP < nbLignesSaisieNGAP Then
            'Suppression  > Masquer ...
            For i = nbChampsNGAP To nbLignesSaisieNGAP - 1
                ' Extra rows are only hidden, never unloaded, so a later larger count can show
                ' them again without loading them.
                rmo.Item(CShort(i)).Visible = False
                presta.Item(CShort(i)).Visible = False
                comp.Item(CShort(i)).Visible = False
                qd.Item(CShort(i)).Visible = False
                nomenc.Item(CShort(i)).Visible = False
                quantite.Item(CShort(i)).Visible = False
                coefficient.Item(CShort(i)).Visible = False
                just.Item(CShort(i)).Visible = False
                montant.Item(CShort(i)).Visible = False
                ep.Item(CShort(i)).Visible = False
                epdate.Item(CShort(i)).Visible = False
                baseremb.Item(CShort(i)).Visible = False
                tauxremb.Item(CShort(i)).Visible = False
                PlusNGAP.Item(CShort(i)).Visible = False
                denombrement.Item(CShort(i)).Visible = False
            Next i
        End If

        'Création
        If nbChampsNGAP > nbMaxLignesSaisieNGAP Then
            ' Aligns the first rmo checkbox with the top of the first presta field.
            rmo.Item((0)).Top = presta.Item((0)).Top
            For i = CInt(nbMaxLignesSaisieNGAP) To nbChampsNGAP - 1
                ' Loading happens only while the array holds fewer controls than requested, so an
                ' index that already exists is never loaded again.
                If rmo.Count() < nbChampsNGAP Then
                    rmo.Load(CShort(i))
                    presta.Load(CShort(i))
                    comp.Load(CShort(i))
                    qd.Load(CShort(i))
                    nomenc.Load(CShort(i))
                    quantite.Load(CShort(i))
                    coefficient.Load(CShort(i))
                    just.Load(CShort(i))
                    montant.Load(CShort(i))
                    ep.Load(CShort(i))
                    epdate.Load(CShort(i))
                    baseremb.Load(CShort(i))
                    tauxremb.Load(CShort(i))
                    PlusNGAP.Load(CShort(i))
                    denombrement.Load(CShort(i))

                    denombrement.Item(CShort(i)).Left = denombrement.Item((0)).Left
                    ' Each new row sits just below the previous one: previous top plus previous
                    ' height, minus 20 twips of overlap. At 15 twips per pixel, a top of 100 px
                    ' and a height of 20 px give 1500 + 300 − 20 = 1780 twips, which is 118.67 px,
                    ' rounded by CInt to 119.
                    denombrement.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((denombrement.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((denombrement.Item(CShort(i - 1))).Height) + -20))

                    ' New controls take their horizontal position from row 0 of their own array.
                    rmo.Item(CShort(i)).Left = rmo.Item((0)).Left
                    presta.Item(CShort(i)).Left = presta.Item((0)).Left
                    comp.Item(CShort(i)).Left = comp.Item((0)).Left
                    qd.Item(CShort(i)).Left = qd.Item((0)).Left
                    nomenc.Item(CShort(i)).Left = nomenc.Item((0)).Left
                    quantite.Item(CShort(i)).Left = quantite.Item((0)).Left
                    coefficient.Item(CShort(i)).Left = coefficient.Item((0)).Left
                    just.Item(CShort(i)).Left = just.Item((0)).Left
                    montant.Item(CShort(i)).Left = montant.Item((0)).Left
                    ep.Item(CShort(i)).Left = ep.Item((0)).Left
                    epdate.Item(CShort(i)).Left = epdate.Item((0)).Left
                    baseremb.Item(CShort(i)).Left = baseremb.Item((0)).Left
                    tauxremb.Item(CShort(i)).Left = tauxremb.Item((0)).Left
                    PlusNGAP.Item(CShort(i)).Left = PlusNGAP.Item((0)).Left
                    ' rmo is placed from the previous presta row, not the previous rmo row, so
                    ' each checkbox stays aligned with its prestation field.
                    rmo.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((presta.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((presta.Item(CShort(i - 1))).Height) + -20))
                    presta.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((presta.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((presta.Item(CShort(i - 1))).Height) + -20))
                    comp.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((comp.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((comp.Item(CShort(i - 1))).Height) + -20))
                    qd.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((qd.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((qd.Item(CShort(i - 1))).Height) + -20))
                    nomenc.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((nomenc.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((nomenc.Item(CShort(i - 1))).Height) + -20))
                    quantite.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((quantite.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((quantite.Item(CShort(i - 1))).Height) + -20))
                    coefficient.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((coefficient.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((coefficient.Item(CShort(i - 1))).Height) + -20))
                    just.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((just.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((just.Item(CShort(i - 1))).Height) + -20))
                    montant.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((montant.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((montant.Item(CShort(i - 1))).Height) + -20))
                    ep.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((ep.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((ep.Item(CShort(i - 1))).Height) + -20))
                    epdate.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((epdate.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((epdate.Item(CShort(i - 1))).Height) + -20))
                    baseremb.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((baseremb.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((baseremb.Item(CShort(i - 1))).Height) + -20))
                    tauxremb.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((tauxremb.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((tauxremb.Item(CShort(i - 1))).Height) + -20))
                    PlusNGAP.Item(CShort(i)).Top = CInt(ImprimanteUtil._TwipsToPixelsY(ImprimanteUtil._PixelsToTwipsY((PlusNGAP.Item(CShort(i - 1))).Top) + ImprimanteUtil._PixelsToTwipsY((PlusNGAP.Item(CShort(i - 1))).Height) + -20))
                End If
            Next i
        End If
        ' The current count always follows the request, but the maximum only grows, because loaded
        ' controls are never removed.
        nbLignesSaisieNGAP = nbChampsNGAP
        If nbLignesSaisieNGAP > nbMaxLignesSaisieNGAP Then
            nbMaxLignesSaisieNGAP = nbLignesSaisieNGAP
        End If

        ' Shows every row below the count, including rows that were hidden by an earlier, smaller
        ' request.
        For j = 0 To nbLignesSaisieNGAP - 1
            rmo.Item(CShort(j)).Visible = True
            presta.Item(CShort(j)).Visible = True
            comp.Item(CShort(j)).Visible = True
            qd.Item(CShort(j)).Visible = True
            nomenc.Item(CShort(j)).Visible = True
            quantite.Item(CShort(j)).Visible = True
            coefficient.Item(CShort(j)).Visible = True
            just.Item(CShort(j)).Visible = True
            montant.Item(CShort(j)).Visible = True
            ep.Item(CShort(j)).Visible = True
            epdate.Item(CShort(j)).Visible = True
            baseremb.Item(CShort(j)).Visible = True
            tauxremb.Item(CShort(j)).Visible = True
            PlusNGAP.Item(CShort(j)).Visible = True
            denombrement.Item(CShort(j)).Visible = True
        Next j

    End Sub
End Class
