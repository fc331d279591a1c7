' Shows the details of one billed service line, either CCAM or NGAP, read from the shared facfse
' structure, and lets the user force its AMO reimbursable amount. For "IK" services of profession
' code "24" or "86" it also lets the user pick an abatement rate. The caller sets typepresta and
' ligneWork before the form loads. Load resolves the service number, fills the list through a
' display routine that computes m_PartAMO and m_PartAMOnew, then sets the amount box and checkbox.
' OK normalises the amount, passes it to forcageMontantPresta, applies any abatement to facfse,
' then closes; the +/- step is kept in the tcecini ini file.
Option Compare Text
Option Strict Off
Option Explicit On
Imports TransCAM_Library.Strfse
Imports TransCAM_Library.structures_publiques_librairie
Imports TransCAM_Library.Interface_entree_librairie
Imports TransCAM_Library.interface_entree_tarifs
Friend Class frmInfosCompPresta
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Chooses which display path Load takes; any value other than CCAM or NGAP shows a message and
    ''' ends the whole application.
    ''' </summary>
    Private m_TypePresta As TransCAM_Library.structures_publiques_librairie.eTypePresta
	''' <summary>
	''' Row in facfse.wprest or facfse.wprestCCAM; it must be set before the form loads.
	''' </summary>
	Private m_LigneWork As Integer
	''' <summary>
	''' Index into facfse.prest, resolved in Load from the work row's wnoprestfac.
	''' </summary>
	Private m_NoPresta As Integer
	''' <summary>
	''' CCAM takes this from wdonneeforcee(4), NGAP from forcagerembamoacteNGAP_lib.
	''' </summary>
	Private m_PartAMOforcee As Boolean
	''' <summary>
	''' Calculated AMO part: base times rate over 100 through arrondi1_lib, minus mtm through
	''' arrondi1_lib; with base 30, rate 70 and mtm 2 it gives 21 - 2 = 19, if arrondi1_lib leaves
	''' those values unchanged.
	''' </summary>
	Private m_PartAMO As Double
	''' <summary>
	''' Amount shown in the box when forcing is already active.
	''' </summary>
	Private m_PartAMOnew As Double
	
    ''' <summary>
    ''' Must be set before Show, because Load selects the display routine from it.
    ''' </summary>
    Public WriteOnly Property typepresta() As TransCAM_Library.structures_publiques_librairie.eTypePresta
        Set(ByVal value As TransCAM_Library.structures_publiques_librairie.eTypePresta)
            m_TypePresta = value
        End Set
    End Property

    Public WriteOnly Property ligneWork() As Integer
        Set(ByVal value As Integer)
            m_LigneWork = value
        End Set
    End Property

    ''' <summary>
    ''' When unchecked, every editing control is disabled and the box shows the calculated amount
    ''' again; Load also calls this directly to sync the controls.
    ''' </summary>
    Private Sub cbForcageAMO_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbForcageAMO.CheckStateChanged
        If cbForcageAMO.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Cmdmoins.Enabled = False
            Cmdplus.Enabled = False
            mtplusmoins.Enabled = False
            tbMontantForce.Enabled = False
            lblMontantForce.Enabled = False
            tbMontantForce.Text = m_PartAMO.ToString("0.00")
        Else
            Cmdmoins.Enabled = True
            Cmdplus.Enabled = True
            mtplusmoins.Enabled = True
            tbMontantForce.Enabled = True
            lblMontantForce.Enabled = True
        End If
    End Sub
	
	''' <summary>
	''' Subtracts the step from the forced amount only if the result stays above zero, so 5,00 minus
	''' 10 leaves the box unchanged; the buttons stay disabled until Timer1 ticks.
	''' </summary>
	Private Sub Cmdmoins_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmdmoins.Click
		Cmdmoins.Enabled = False
		Cmdplus.Enabled = False
		If IsNumeric(tbMontantForce.Text) And IsNumeric(mtplusmoins.Text) Then
			If CDbl(tbMontantForce.Text) - CDbl(mtplusmoins.Text) > 0 Then
				tbMontantForce.Text = (CDbl(tbMontantForce.Text) - CDbl(mtplusmoins.Text)).ToString("0.00")
			End If
		Else
		End If
		Timer1.Enabled = True
	End Sub
	
	''' <summary>
	''' Mirror of the minus button; the positive check only matters when the step is negative.
	''' </summary>
	Private Sub Cmdplus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmdplus.Click
		Cmdmoins.Enabled = False
		Cmdplus.Enabled = False
		If IsNumeric(tbMontantForce.Text) And IsNumeric(mtplusmoins.Text) Then
			If CDbl(tbMontantForce.Text) + CDbl(mtplusmoins.Text) > 0 Then
				tbMontantForce.Text = (CDbl(tbMontantForce.Text) + CDbl(mtplusmoins.Text)).ToString("0.00")
			End If
		Else
		End If
		Timer1.Enabled = True
	End Sub

    ''' <summary>
    ''' Turns the combo index into a percent: 1 gives 50, 2 gives 100, and anything else, including
    ''' -1 for no selection, gives 0; Load applies the reverse mapping.
    ''' </summary>
    Private Function getTauxAbat(ByVal index As Integer) As Integer

        If index = 1 Then
            Return 50
        ElseIf index = 2 Then
            Return 100
        End If

        Return 0
    End Function
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim tauxabat As Integer
		
        ' Normalises the decimal separator before the library call and the CDbl below read the
        ' text.
        tbMontantForce.Text = TransCAM_Library.interface_entree_generale_librairie.MontantPoint2Virgule(tbMontantForce.Text)

        ' Runs whether or not the abatement block below applies; it gets the forced flag, the box
        ' text and the calculated m_PartAMO.
        TransCAM_Library.interface_entree_tarifs.forcageMontantPresta(cbForcageAMO.Checked, tbMontantForce.Text, m_TypePresta, m_NoPresta, m_LigneWork, m_PartAMO)

        ' The abatement recalculation is done only when Load made the rate combo visible.
        If (cbTauxAbat.Visible = True) Then
            Dim indexAbat As Integer = cbTauxAbat.SelectedIndex
            tauxabat = getTauxAbat(indexAbat)

            Dim sCodeProfession As String
            Dim sZoneTarif As String

            ' With no executant identifier, the profession code and tariff zone come from fields
            ' 13 and 14 of the current card situation; otherwise they come from the executant
            ' line.
            If Trim(saisiefse(indc).executantligne.numident) = "" Then
                sCodeProfession = (situcps(situec).Fields(13))
                sZoneTarif = (situcps(situec).Fields(14))
            Else
                sCodeProfession = saisiefse(indc).executantligne.specia
                sZoneTarif = saisiefse(indc).executantligne.zonetarif
            End If

            Dim wdenombrement As Short

            ' Forced: the typed amount becomes both bases, and only the paid amount is reduced, so
            ' 40,00 at 50 percent leaves the base at 40,00 and pays 20,00.
            If cbForcageAMO.Checked = True Then
                facfse.prest(m_NoPresta).baseremb = CDbl(tbMontantForce.Text)
                facfse.prest(m_NoPresta).baserembthAMO = facfse.prest(m_NoPresta).baseremb
                facfse.prest(m_NoPresta).montantpaye = facfse.prest(m_NoPresta).baseremb * (100 - tauxabat) / 100
                facfse.wprest(m_LigneWork).wmontantpaye = facfse.prest(m_NoPresta).baseremb * (100 - tauxabat) / 100
            Else

                ' The lines below read facfse.prest(m_NoPresta).baseremb after this call; 100000
                ' is passed as given.
                wdenombrement = TransCAM_Library.Rembkilo.rembkilom1(facfse.ident.datfse, TransCAM_Library.Interface_entree_cps.dettypps(situcps(situec).Fields(13)), situcps(situec).Fields(12), Val(sCodeProfession), facfse.prest(m_NoPresta).presta_Renamed, sZoneTarif, facfse.prest(m_NoPresta).presta_Renamed, facfse.prest(m_NoPresta).quantite, 100000, facfse.prest(m_NoPresta).baseremb, facfse.prest(m_NoPresta).denombrement)

                'recalcul base de remboursement clé AMO
                facfse.prest(m_NoPresta).baserembthAMO = TransCAM_Library.ssvfse.calculbaserembthAMO_NGAP(situcps(situec).Fields(12), facfse.prest(m_NoPresta).baseremb, facfse.prest(m_NoPresta).presta_Renamed, CDate(TransCAM_Library.Strfse.saisiefse(TransCAM_Library.structures_publiques_librairie.indc).datesaisie))

                ' Here the base itself is reduced and paid equals it, so base 30 at 50 percent
                ' becomes 15 and pays 15; the theoretical AMO base above was computed before this
                ' reduction.
                facfse.prest(m_NoPresta).baseremb = facfse.prest(m_NoPresta).baseremb * (100 - tauxabat) / 100
                facfse.prest(m_NoPresta).montantpaye = facfse.prest(m_NoPresta).baseremb
                facfse.wprest(m_LigneWork).wmontantpaye = facfse.prest(m_NoPresta).baseremb
            End If
            ' Spécial dépassement de 100%
            If tauxabat = 100 Then
                facfse.wprest(m_LigneWork).wqualifdep = "G"
            ElseIf facfse.wprest(m_LigneWork).wqualifdep = "G" Then
                facfse.wprest(m_LigneWork).wqualifdep = ""
            End If
            ' Stored so that Load preselects the same rate next time.
            facfse.prest(m_NoPresta).tauxabat = tauxabat


        End If
        Me.Close()
	End Sub
	
	''' <summary>
	''' Closes without writing to facfse; FormClosed still saves the layout.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	Private Sub frmInfosCompPresta_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim Cnt As Integer
		Dim sValeur As String
			' Buffer for GetPrivateProfileString, which returns the number of characters copied,
			' so only the first Cnt characters are used.
			sValeur = Space(255)
			Cnt = GetPrivateProfileString("FrmInfosCompPresta", "mtdefaut", "", sValeur, 255, tcecini)
			' A missing or non-numeric default step leaves the step blank, so the +/- buttons
			' change nothing until one is typed.
			If Cnt > 0 And IsNumeric(Trim(Strings.Left(sValeur, Cnt))) Then
                mtplusmoins.Text = Strings.Left(sValeur, Cnt)
			Else
                mtplusmoins.Text = ""
			End If
		
		' Each branch resolves m_NoPresta from its own work array before the display routine uses
		' it.
		Select Case m_TypePresta
			Case TransCAM_Library.structures_publiques_librairie.eTypePresta.modeccam
				Me.Text &= "CCAM : " & facfse.wprestCCAM(m_LigneWork).wacteCCAM
				m_NoPresta = facfse.wprestCCAM(m_LigneWork).wnoprestfac
				AffichageInfosCCAM()
			Case TransCAM_Library.structures_publiques_librairie.eTypePresta.ModeNGAP
				m_NoPresta = facfse.wprest(m_LigneWork).wnoprestfac
				Me.Text &= "NGAP : " & facfse.prest(m_NoPresta).presta_Renamed
				AffichageInfosNGAP()
			Case Else
				MsgBox("ERREUR SYSTEME : Mauvais m_TypePresta dans frmInfosCompPresta")
				End
		End Select
		
		' Must follow the display routine, which sets m_PartAMOforcee, m_PartAMO and m_PartAMOnew.
		If m_PartAMOforcee = True Then
			tbMontantForce.Text = m_PartAMOnew.ToString("0.00")
		Else
			tbMontantForce.Text = m_PartAMO.ToString("0.00")
		End If
		' Setting CheckState raises the event only on a change, so the handler is then called
		' directly to sync the controls in every case.
		cbForcageAMO.CheckState = IIf(m_PartAMOforcee, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        cbForcageAMO_CheckStateChanged(cbForcageAMO, New System.EventArgs())

        'Gestion taux d'Abattement
        If (facfse.prest(m_NoPresta).presta_Renamed.Contains("IK") And (situcps(situec).Fields(13) = "24" Or situcps(situec).Fields(13) = "86")) Then
            lblTauxAbat.Visible = True
            cbTauxAbat.Visible = True
            ' A stored rate other than 50 or 100 leaves the combo's current selection.
            If facfse.prest(m_NoPresta).tauxabat = 50 Then
                cbTauxAbat.SelectedIndex = 1
            ElseIf facfse.prest(m_NoPresta).tauxabat = 100 Then
                cbTauxAbat.SelectedIndex = 2
            End If
        Else
            lblTauxAbat.Visible = False
            cbTauxAbat.Visible = False
            ' The hidden combo is reset, though Command1 skips the abatement block while it is
            ' hidden.
            cbTauxAbat.SelectedIndex = 0
        End If

	End Sub
	
	Private Sub AffichageInfosCCAM()
		lbInfos.Items.Clear()
		lbInfos.Items.Add("Prestation : " & m_NoPresta.ToString("000"))
		
		lbInfos.Items.Add("")
		lbInfos.Items.Add("Base de remboursement : " & facfse.wprestCCAM(m_LigneWork).wbaseremb.ToString("0.00"))
		lbInfos.Items.Add("Taux de remboursement : " & CStr(facfse.wprestCCAM(m_LigneWork).wtauxremb))
		lbInfos.Items.Add("Majoration Ticket modérateur hors parcours : " & facfse.prest(m_NoPresta).mtm.ToString("0.00"))
		
		lbInfos.Items.Add("")
		lbInfos.Items.Add("Base de remboursement Hors forfait : " & facfse.wprestCCAM(m_LigneWork).wbaserembhorsforfait.ToString("0.00"))
		lbInfos.Items.Add("Base de remboursement Théorique AMO : " & facfse.wprestCCAM(m_LigneWork).wbaserembthAMO.ToString("0.00"))
		lbInfos.Items.Add("Montant personnel prestation : " & facfse.wprestCCAM(m_LigneWork).wmontantpersonnelpresta.ToString("0.00"))
		lbInfos.Items.Add("Prix unitaire prestation : " & facfse.wprestCCAM(m_LigneWork).wprixunitaire.ToString("0.00"))
		
		lbInfos.Items.Add("")
		lbInfos.Items.Add("Justificatif d'Exonération forçé : " & facfse.wprestCCAM(m_LigneWork).wdonneeforcee(0))
		lbInfos.Items.Add("Montant payé forçé : " & facfse.wprestCCAM(m_LigneWork).wdonneeforcee(1))
		lbInfos.Items.Add("Base de remboursement forçée : " & facfse.wprestCCAM(m_LigneWork).wdonneeforcee(2))
		lbInfos.Items.Add("Prix unitaire forçé : " & facfse.wprestCCAM(m_LigneWork).wdonneeforcee(3))
		
		lbInfos.Items.Add("")
		Dim i As Short
		Dim sTmp As String
		sTmp = ""
		' Joins forcing codes 1 to nbforcageCCAM with commas; a zero count shows "Aucun".
		For i = 1 To facfse.prest(m_NoPresta).nbforcageCCAM
			If sTmp = "" Then
                sTmp = "Forçages CCAM : " & facfse.prest(m_NoPresta).forcageCCAM(i)
			Else
                sTmp = sTmp & ", " & facfse.prest(m_NoPresta).forcageCCAM(i)
			End If
		Next 
		If sTmp <> "" Then
			lbInfos.Items.Add(sTmp)
		Else
            lbInfos.Items.Add("Forçages CCAM : Aucun")
		End If
		
		lbInfos.Items.Add("")
		' Computed after the list is filled, and Load reads it as the unforced amount.
		m_PartAMO = arrondi1_lib(facfse.wprestCCAM(m_LigneWork).wbaseremb * facfse.wprestCCAM(m_LigneWork).wtauxremb / 100) - arrondi1_lib(facfse.prest(m_NoPresta).mtm)
		
		lbInfos.Items.Add("Montant remboursable AMO forçé : " & facfse.wprestCCAM(m_LigneWork).wdonneeforcee(4))
		lbInfos.Items.Add("Montant remboursable AMO calculé : " & m_PartAMO.ToString("0.00"))
		' When the flag is set, the stored wrembamoforce becomes the amount shown in the box;
		' otherwise it equals the calculated part.
		If facfse.wprestCCAM(m_LigneWork).wdonneeforcee(4) = True Then
			m_PartAMOforcee = True
			m_PartAMOnew = arrondi1_lib(facfse.wprestCCAM(m_LigneWork).wrembamoforce)
			lbInfos.Items.Add("Montant remboursable AMO : " & m_PartAMOnew.ToString("0.00"))
		Else
			m_PartAMOnew = m_PartAMO
		End If
	End Sub
	
	Private Sub AffichageInfosNGAP()
		' The forced flag comes from the library before the list is built, unlike the CCAM path.
		m_PartAMOforcee = forcagerembamoacteNGAP_lib(m_NoPresta)
		lbInfos.Items.Clear()
		lbInfos.Items.Add("Prestation : " & m_NoPresta.ToString("000"))
		
		lbInfos.Items.Add("")
		lbInfos.Items.Add("Base de remboursement : " & facfse.prest(m_NoPresta).baseremb.ToString("0.00"))
		lbInfos.Items.Add("Taux de remboursement : " & facfse.prest(m_NoPresta).tauxremb.ToString("0.00"))
		lbInfos.Items.Add("Majoration Ticket modérateur hors parcours : " & facfse.prest(m_NoPresta).mtm.ToString("0.00"))
		
		lbInfos.Items.Add("")
		Dim i As Short
		Dim sTmp As String
		sTmp = ""
		' Same comma join as the CCAM path, over forcageacteNGAP.
		For i = 1 To facfse.prest(m_NoPresta).nbforcageacteNGAP
			If sTmp = "" Then
				sTmp = "Forçages NGAP : " & facfse.prest(m_NoPresta).forcageacteNGAP(i)
			Else
                sTmp = sTmp & ", " & facfse.prest(m_NoPresta).forcageacteNGAP(i)
			End If
		Next 
		If sTmp <> "" Then
			lbInfos.Items.Add(sTmp)
		Else
            lbInfos.Items.Add("Forçages NGAP : Aucun")
		End If
		
		lbInfos.Items.Add("")
		m_PartAMO = arrondi1_lib(facfse.prest(m_NoPresta).baseremb * facfse.prest(m_NoPresta).tauxremb / 100) - arrondi1_lib(facfse.prest(m_NoPresta).mtm)
		' Always taken from the stored rembamo, but Load shows it only when the flag is set.
		m_PartAMOnew = arrondi1_lib(facfse.prest(m_NoPresta).rembamo)
		If m_PartAMOforcee = True Then
			lbInfos.Items.Add("Montant remboursable AMO forçé : Vrai")
			lbInfos.Items.Add("Montant remboursable AMO calculé : " & m_PartAMO.ToString("0.00"))
			lbInfos.Items.Add("Montant remboursable AMO : " & m_PartAMOnew.ToString("0.00"))
		Else
            lbInfos.Items.Add("Montant remboursable AMO forçé : Faux")
			lbInfos.Items.Add("Montant remboursable AMO calculé: " & m_PartAMO.ToString("0.00"))
		End If
		
	End Sub

	Private Sub frmInfosCompPresta_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Dim lValeur As String
		Dim Cnt As Integer
		lValeur = ""
		
		' Layout is saved only in the normal window state, so maximized or minimized sizes are not
		' stored.
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
			' Conversion.Str adds a leading space for positive numbers, hence Trim.
			lValeur = Trim(Conversion.Str(Me.Width))
			Cnt = WritePrivateProfileString("FrmInfosCompPresta", "widthn", lValeur, tcecini)
			lValeur = Trim(Conversion.Str(Me.Height))
			Cnt = WritePrivateProfileString("FrmInfosCompPresta", "heightn", lValeur, tcecini)
            lValeur = Trim(Conversion.Str(Me.Top))
			Cnt = WritePrivateProfileString("FrmInfosCompPresta", "topn", lValeur, tcecini)
            lValeur = Trim(Conversion.Str(Me.Left))
			Cnt = WritePrivateProfileString("FrmInfosCompPresta", "leftn", lValeur, tcecini)
			' The step is saved only if it is non-blank and forcing is checked.
			If mtplusmoins.Text <> "" And cbForcageAMO.CheckState = System.Windows.Forms.CheckState.Checked Then
				Cnt = WritePrivateProfileString("FrmInfosCompPresta", "mtdefaut", mtplusmoins.Text, tcecini)
			End If
		End If
		
	End Sub
	
	Private Sub mtplusmoins_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mtplusmoins.Leave
        ' Keeps the step text in the same decimal form that CDbl reads in the +/- handlers.
        mtplusmoins.Text = TransCAM_Library.interface_entree_generale_librairie.MontantPoint2Virgule(mtplusmoins.Text)
	End Sub
	
	Private Sub tbMontantForce_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbMontantForce.Leave
        tbMontantForce.Text = TransCAM_Library.interface_entree_generale_librairie.MontantPoint2Virgule(tbMontantForce.Text)
	End Sub
	
	''' <summary>
	''' Re-enables the +/- buttons one interval after a click and stops the timer.
	''' </summary>
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		Cmdmoins.Enabled = True
		Cmdplus.Enabled = True
		Timer1.Enabled = False
	End Sub
End Class
