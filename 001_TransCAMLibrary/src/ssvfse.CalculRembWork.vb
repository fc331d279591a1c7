' Computes, for one work line of the invoice held in Strfse.facfse, the reimbursement base, the
' AMO rate and the amounts that follow from them, writing the results straight into the shared
' structures. The NGAP routine finds the base with Rembkilom1 or Mbaseremb.baseremb, picks the
' rate with Tauremb.tauxremb from the beneficiary's Vitale coverage, and then derives rembamo and
' the complementary amount. The CCAM routine only sets the rate on a line whose base is already
' filled in. Both read the current beneficiary (benec) and CPS situation (situec), so these must
' be selected first; when either is 0, the line's base and rate are set to zero.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Public Module ssvfse
	''' <summary>
	''' indicework selects the entry in facfse.wprest, and that entry's wnoprestfac selects the
	''' facfse.prest record that gets written. wwindfse1 selects the entry screen in saisiefse, and
	''' wwindfse2 selects its prestfac slot. The steps run in a fixed order: base, then rate, then
	''' the qualifier overrides, then mtm, then rembamo, then the complementary amount. Each step
	''' reads what the step before it left in the record.
	''' </summary>
	Public Sub CalculBaseTauxRembW_140_NGAP(ByRef indicework As Integer, ByRef wwindfse1 As Integer, ByRef wwindfse2 As Integer)
		Dim wmajornuitferie As Double
		Dim wapplitarifa As Short
		Dim wtauxpart As Double
		Dim wcodjustif As Short
		Dim Wtwo As String
		Dim wretour As Integer
		Dim wspecial As String
		Dim wzonetarif As String
		' Holds the record's rembcomp as it was on entry. It is a Double local, so the tauxremb
		' calls that receive it cannot change the record's own rembcomp through it.
		Dim wpresta As Double = Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembcomp
		Dim wamo As String
		Dim wremb As String
		Dim wfse1920 As String
		' Without a selected beneficiary and CPS situation, no coverage or practitioner data
		' exists to compute from. The Else at the end then zeroes base and rate instead.
		If structures_publiques_cartevitale.benec > 0 And structures_publiques_cps.situec > 0 Then
			' In VB, "=" binds tighter than Not, so the second test means prestfac(wwindfse2) <>
			' 0. Both the work line and the screen slot must point at a real invoice line.
			If Strfse.facfse.wprest(indicework).wnoprestfac <> 0 AndAlso Not Strfse.saisiefse(wwindfse1).prestfac(wwindfse2) = 0 Then
				' A line with an empty act code is left exactly as it was, including its base and
				' rate.
				If Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed <> "" Then
					' Resets the working flags so that a branch which does not set them, such as
					' the IK case for Wtwo, passes empty strings to tauxremb.
					wspecial = ""
					wzonetarif = ""
					wapplitarifa = 0
					Wtwo = ""
					wremb = ""
					wamo = ""
					wfse1920 = ""
					' When the line names no executant, the specialty and tariff zone come from
					' fields 13 and 14 of the current CPS situation. Otherwise they come from the
					' line's own executant.
					If Trim(Strfse.saisiefse(wwindfse1).executantligne.numident) = "" Then
						wspecial = structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13)
						wzonetarif = structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(14)
					Else
						wspecial = Strfse.saisiefse(wwindfse1).executantligne.specia
						wzonetarif = Strfse.saisiefse(wwindfse1).executantligne.zonetarif
					End If
					' calcul montant maj
					Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb = 0
					' Each branch fills baseremb; because it was zeroed just above, a lookup that
					' writes nothing leaves a base of 0. wretour from these lookups is not
					' checked.
					Select Case Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed 'OK
						Case "IK", "IKM", "IKS" 'OK
							' Rembkilom1 receives the act code twice, once where other calls pass
							' a specialty-like value and once as the act. It also receives
							' quantity, paid amount and count, and fills baseremb.
							wretour = Rembkilom1(Strfse.facfse.ident.datfse, vbcartecps.typps, structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(12), wspecial, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, wzonetarif, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).quantite, Strfse.facfse.wprest(indicework).wmontantpaye, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb, Strfse.facfse.wprest(indicework).wdenombrement)
							' The IK group gets a fixed 100 % rate here. The tauxremb calls below
							' still receive tauxremb and may replace it.
							Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb = 100
							If Not donfds.forcagerembamoacteNGAP(Strfse.facfse.wprest(indicework).wnoprestfac) Then
								Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembamo = donfds.arrondi1(donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb) * Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb / 100)
							End If
						Case "ID", "IF", "IFA", "IFN", "IFO", "IFP", "IFR", "IFS"
							' Same base lookup as the IK group, but the rate is not set here. The
							' provisional rembamo below therefore uses whatever tauxremb the
							' record already held.
							wretour = Rembkilom1(Strfse.facfse.ident.datfse, vbcartecps.typps, structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(12), wspecial, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, wzonetarif, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).quantite, Strfse.facfse.wprest(indicework).wmontantpaye, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb, Strfse.facfse.wprest(indicework).wdenombrement)
							If Not donfds.forcagerembamoacteNGAP(Strfse.facfse.wprest(indicework).wnoprestfac) Then
								Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembamo = donfds.arrondi1(donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb) * Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb / 100)
							End If
							' Wtwo becomes "O" only for justification code 3 on an act that is not
							' flagged actenouveaune. This is the same rule as in the general case
							' below.
							If Strfse.facfse.wprest(indicework).wcodjustif = 3 And Strfse.facfse.ident.actenouveaune = False Then
								Wtwo = "O"
							Else
								Wtwo = "N"
							End If
						' Unreachable after the non-empty test on the act code; left as an
						' explicit no-op.
						Case "" 'rien
						Case Else
							' HN forces qualifier "N", which makes the override after the rate
							' lookup zero both base and rate.
							If Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed = "HN" Then
								Strfse.facfse.wprest(indicework).wqualifdep = "N"
							End If
							If Strfse.facfse.wprest(indicework).wcodjustif = 3 And Strfse.facfse.ident.actenouveaune = False Then
								Wtwo = "O"
							Else
								Wtwo = "N"
							End If
							' cherche base remboursement only
							wretour = 0
							' The saisie date is passed twice, together with Now and a fixed
							' 01/01/1997 date string. The coefficient is coefficient / diviseur
							' rounded; a diviseur of 0 yields an infinite or NaN Double, not an
							' exception. Besides baseremb, this call is the only place that fills
							' wmajornuitferie.
							wretour = Mbaseremb.baseremb(CDate(Strfse.saisiefse(wwindfse1).datesaisie), CDate(Strfse.saisiefse(wwindfse1).datesaisie), Now, "01/01/1997", vbcartecps.typps, wspecial, structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(12), Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).coefficient / Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).diviseur), Trim(Strfse.facfse.wprest(indicework).wcomplementp), "", wzonetarif, "", "", Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).prixunitaire, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).quantite, Strfse.facfse.wprest(indicework).wmontantpaye, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).naturemajo, wmajornuitferie, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb, Strfse.facfse.wprest(indicework).wdenombrement)
					End Select
					' For the IK and ID/IF groups, wmajornuitferie keeps its Double default of 0,
					' so the shared value is reset rather than left over from an earlier line.
					donfds.wmajornuitferie = wmajornuitferie
					' cherche taux
					If Strfse.facfse.wprest(indicework).wcodjustif = 1 Then
						wamo = "O"
					Else
						wamo = "N"
					End If
					' wamo, wremb and Wtwo are "O"/"N" strings because that is the form tauxremb
					' receives them in.
					If Strfse.facfse.ident.actenouveaune Then
						wremb = "O"
					Else
						wremb = "N"
					End If
					If Strfse.facfse.ident.actes_en_serie = False Then
						' With Option Strict Off, assigning a Boolean to this String stores "True"
						' or "False". tauxremb therefore sees "True" exactly when the invoice is
						' not in series.
						wfse1920 = True
					Else
						wfse1920 = False
					End If
					Dim general, testsituationjc As String
					general = "general"
					testsituationjc = "testsituationjc"
					' GetPrivateProfileInt reads key testsituationjc of section general from the
					' tcecini file and defaults to 0. The test prompts appear only when that key
					' is 1 and VITALE_TYPE_LECTURE is 0.
					If GetPrivateProfileint(general, testsituationjc, 0, structures_publiques_librairie.tcecini) = 1 _
					 AndAlso structures_publiques_cartevitale.VITALE_TYPE_LECTURE = 0 Then
						' The prompts overwrite the regime, ALD and situation fields of the
						' in-memory card data before any rate lookup reads them. The edits
						' therefore also affect later lines and routines that read the same card
						' data.
						structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME) = InputBox("Test code Régime", "Tests JC", structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME))
						structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_ALD) = InputBox("Test code ALD", "Tests JC", structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_ALD))
						structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION) = InputBox("Test situation", "Tests JC", structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION))
					End If
					' Without a card, or in degraded mode with no card present, coverage comes
					' from the typed situationsansvitale string rather than from the card.
					If Strfse.facfse.ident.fsesansvitale Or (Strfse.facfse.ident.mode_degrade And structures_publiques_cartevitale.vitale_presente = False) Then
						' The birth date field is rearranged from year-month-day order to
						' DD/MM/YYYY. For example, "19800523" becomes "23/05/1980", from Mid 7,2
						' then Mid 5,2 then Mid 1,4. The same conversion appears in every tauxremb
						' call below.
						wretour = Tauremb.tauxremb(Val(structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME)), vbcartecps.typps, Val(wspecial), Strfse.facfse.ident.situationsansvitale, Strfse.saisiefse(wwindfse1).wald, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(wwindfse1).datesaisie), Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, structures_publiques_librairie.date_de_reference_AMO, wfse1920, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).coefficient / Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).diviseur), structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_GESTION), wamo, Wtwo, wremb, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb, wpresta, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).codjustif)
						' The coverage shown on the line is split from the same string: its first
						' character becomes ald and its last four characters become situation. For
						' "X1234" that gives "X" and "1234".
						Strfse.saisiefse(wwindfse1).couvertureligne.ald = Microsoft.VisualBasic.Left(Strfse.facfse.ident.situationsansvitale, 1)
						Strfse.saisiefse(wwindfse1).couvertureligne.situation = Microsoft.VisualBasic.Right(Strfse.facfse.ident.situationsansvitale, 4)
					ElseIf declare32.soinsdentaires = False And Val(structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME)) <> 4 And Val(structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME)) <> 3 Then
						' A VOIR SOINS ETRANGER
						vbcartevitale.voiraldbis(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_ALD), Strfse.facfse.ident.datpres, CDate(Strfse.saisiefse(wwindfse1).datesaisie))
						' These two calls run before the comparison; their return values are
						' discarded here. This branch is taken only when the line is not dental
						' and the regime code, read with Val, is neither 3 nor 4.
						vbcartevitale.voirsitubis(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), Strfse.facfse.ident.datpres, CDate(Strfse.saisiefse(wwindfse1).datesaisie))
						' Builds two coverage keys of the form ALD & situation formatted "0000",
						' so a situation of 7 becomes "0007". The left key uses the AMO reference
						' date and the right key uses the saisie date. When they differ, the rate
						' is computed both ways below; when they match, one lookup suffices.
						If interface_entree_vitale.voirald(structures_publiques_cartevitale.benec, structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)) & VB6.Format(vbcartevitale.voirsitu(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000") <> vbcartevitale.voiraldbis(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_ALD), CDate(Strfse.saisiefse(wwindfse1).datesaisie), CDate(Strfse.saisiefse(wwindfse1).datesaisie)) & VB6.Format(vbcartevitale.voirsitubis(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), CDate(Strfse.saisiefse(wwindfse1).datesaisie), CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000") Then
							' This first lookup, with the reference-date key, passes locals as the
							' last three arguments instead of the record's tauxremb, rembcomp and
							' codjustif. Whatever it returns stays out of the record until it is
							' compared with the second lookup.
							wretour = Tauremb.tauxremb(Val(structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME)), vbcartecps.typps, Val(wspecial), interface_entree_vitale.voirald(structures_publiques_cartevitale.benec, structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)) & VB6.Format(vbcartevitale.voirsitu(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000"), Strfse.saisiefse(wwindfse1).wald, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(wwindfse1).datesaisie), Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, structures_publiques_librairie.date_de_reference_AMO, wfse1920, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).coefficient / Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).diviseur), structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_GESTION), wamo, Wtwo, wremb, wapplitarifa, wtauxpart, wcodjustif)
							' If the reference-date lookup fails, nothing more happens in this
							' branch. The record keeps its previous rate fields and the line's
							' coverage display is not updated.
							If wretour >= 0 Then
								Strfse.saisiefse(wwindfse1).couvertureligne.ald = interface_entree_vitale.voirald(structures_publiques_cartevitale.benec, structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie))
								Strfse.saisiefse(wwindfse1).couvertureligne.situation = VB6.Format(vbcartevitale.voirsitu(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000")
								' The second lookup uses the saisie-date key and writes into the
								' record's own rate fields.
								wretour = Tauremb.tauxremb(Val(structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME)), vbcartecps.typps, Val(wspecial), vbcartevitale.voiraldbis(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_ALD), CDate(Strfse.saisiefse(wwindfse1).datesaisie), CDate(Strfse.saisiefse(wwindfse1).datesaisie)) & VB6.Format(vbcartevitale.voirsitubis(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), CDate(Strfse.saisiefse(wwindfse1).datesaisie), CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000"), Strfse.saisiefse(wwindfse1).wald, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(wwindfse1).datesaisie), Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, structures_publiques_librairie.date_de_reference_AMO, wfse1920, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).coefficient / Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).diviseur), structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_GESTION), wamo, Wtwo, wremb, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembcomp, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).codjustif)
								' If the saisie-date lookup fails, the reference-date result is
								' copied in.
								If wretour < 0 Then
									Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb = wapplitarifa
									Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembcomp = wtauxpart
									Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).codjustif = wcodjustif
								ElseIf Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb < wapplitarifa Then
									Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb = wapplitarifa
									Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembcomp = wtauxpart
									Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).codjustif = wcodjustif
								Else
									' The saisie-date rate was at least as high, so the displayed
									' coverage is switched to the saisie-date key to match the
									' rate that was kept.
									Strfse.saisiefse(wwindfse1).couvertureligne.ald = vbcartevitale.voiraldbis(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_ALD), CDate(Strfse.saisiefse(wwindfse1).datesaisie), CDate(Strfse.saisiefse(wwindfse1).datesaisie))
									Strfse.saisiefse(wwindfse1).couvertureligne.situation = VB6.Format(vbcartevitale.voirsitubis(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), CDate(Strfse.saisiefse(wwindfse1).datesaisie), CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000")
								End If
							End If
						Else
							' Both keys agree, so a single lookup is made with the reference-date
							' key. Its result is not checked before the coverage display is set.
							wretour = Tauremb.tauxremb(Val(structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME)), vbcartecps.typps, Val(wspecial), interface_entree_vitale.voirald(structures_publiques_cartevitale.benec, structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)) & VB6.Format(vbcartevitale.voirsitu(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000"), Strfse.saisiefse(wwindfse1).wald, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(wwindfse1).datesaisie), Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, structures_publiques_librairie.date_de_reference_AMO, wfse1920, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).coefficient / Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).diviseur), structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_GESTION), wamo, Wtwo, wremb, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb, wpresta, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).codjustif)
							Strfse.saisiefse(wwindfse1).couvertureligne.ald = interface_entree_vitale.voirald(structures_publiques_cartevitale.benec, structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie))
							Strfse.saisiefse(wwindfse1).couvertureligne.situation = VB6.Format(vbcartevitale.voirsitu(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000")
						End If
					Else
						' Dental care, or regime 3 or 4, skips the two-date comparison and uses
						' the reference-date coverage directly.
						wretour = Tauremb.tauxremb(Val(structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME)), vbcartecps.typps, Val(wspecial), interface_entree_vitale.voirald(structures_publiques_cartevitale.benec, structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)) & VB6.Format(vbcartevitale.voirsitu(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000"), Strfse.saisiefse(wwindfse1).wald, Strfse.facfse.ident.accfse, CDate(Strfse.saisiefse(wwindfse1).datesaisie), Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, structures_publiques_librairie.date_de_reference_AMO, wfse1920, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).presta_Renamed, donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).coefficient / Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).diviseur), structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_GESTION), wamo, Wtwo, wremb, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb, wpresta, Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).codjustif)
						Strfse.saisiefse(wwindfse1).couvertureligne.ald = interface_entree_vitale.voirald(structures_publiques_cartevitale.benec, structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie))
						Strfse.saisiefse(wwindfse1).couvertureligne.situation = VB6.Format(vbcartevitale.voirsitu(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), structures_publiques_librairie.date_de_reference_AMO, CDate(Strfse.saisiefse(wwindfse1).datesaisie)), "0000")
					End If
					' The qualifier overrides run after the rate lookup, so they win over any rate
					' tauxremb produced. "G" zeroes the rate and the complementary share but keeps
					' the base.
					If Strfse.facfse.wprest(indicework).wqualifdep = "G" Then
						Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb = 0
						Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembcomp = 0
					End If
					' "N", which is also forced for HN above, zeroes both base and rate. rembamo
					' then comes out as minus the rounded mtm.
					If Strfse.facfse.wprest(indicework).wqualifdep = "N" Then
						Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb = 0
						Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb = 0
					End If
					' Runs once base and rate are final and before rembamo, which subtracts the
					' line's mtm. Its return value is not used.
					wretour = mparcoursdesoins.calculmtmhorsparcours(wwindfse1, wwindfse2)
					If Not donfds.forcagerembamoacteNGAP(Strfse.facfse.wprest(indicework).wnoprestfac) Then
						' rembamo is the rounded base times the rate, minus the rounded mtm, then
						' rounded. For example, base 16.50 at 70 with mtm 0 gives 11.55 before the
						' outer arrondi1. Lines whose AMO amount was forced keep their rembamo.
						Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembamo = donfds.arrondi1(donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb) * Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb / 100 - donfds.arrondi1(Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).mtm))
					End If
					' The cap applies only to rates above 100. For example, base 20 at 115 gives
					' 23; with a paid amount of 21, rembamo becomes 21.
					If Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb > 100 And Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembamo > Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).montantpaye Then
						Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembamo = Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).montantpaye
					End If
					' When STS is in use, rembcomp is left untouched here.
					If structures_publiques_sts.utilisationSTS = False Then
						If Strfse.facfse.ident.tpcomp = "O" Then
							If Not Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembcompforce Then
								' This call addresses the record through
								' saisiefse(wwindfse1).prestfac(wwindfse2), the slot checked
								' nonzero on entry, whereas the rest of the method uses
								' wprest(indicework).wnoprestfac. Its return goes to the shared
								' res.
								structures_publiques_librairie.res = Mutuelles.rembcomp(Mutuelles.enrmut, Strfse.facfse.wprest(indicework).wmontantpaye, Strfse.facfse.prest(Strfse.saisiefse(wwindfse1).prestfac(wwindfse2)).baseremb, Strfse.facfse.prest(Strfse.saisiefse(wwindfse1).prestfac(wwindfse2)).tauxremb, Strfse.facfse.prest(Strfse.saisiefse(wwindfse1).prestfac(wwindfse2)).presta_Renamed, donfds.arrondi1(Strfse.facfse.prest(Strfse.saisiefse(wwindfse1).prestfac(wwindfse2)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(wwindfse1).prestfac(wwindfse2)).diviseur), Strfse.facfse.prest(Strfse.saisiefse(wwindfse1).prestfac(wwindfse2)).quantite, Strfse.facfse.prest(Strfse.saisiefse(wwindfse1).prestfac(wwindfse2)).rembcomp)
							End If
						Else
							' Without tpcomp "O", no complementary amount is kept on the line.
							Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).rembcomp = 0
						End If
					End If
				End If
			End If
		Else
			' Reached when no beneficiary or CPS situation is selected. The line is still looked
			' up through wnoprestfac, so that index must be valid even here.
			Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).baseremb = 0
			Strfse.facfse.prest(Strfse.facfse.wprest(indicework).wnoprestfac).tauxremb = 0
		End If
	End Sub
	''' <summary>
	''' The rate and AMO amount of CCAM work line indicework, as CalculBaseTauxRembW_140_NGAP gives them for
	''' an NGAP line: the base is the one the line holds (BC1_LigneWork or CalculMontantPrestation set it
	''' before), the rate comes from tauxremb with the beneficiary's coverage on dateActe, unless the
	''' justification was forced (wdonneeforcee(0)). Qualifier "G" zeroes the rate, "N" base and rate.
	''' </summary>
	Public Sub CalculBaseTauxRembW_140_CCAM(ByRef indicework As Integer, ByVal dateActe As Date)
		' Only the rate is computed here; wbaseremb is read as the line already holds it and is
		' changed only by the "N" qualifier or the guard.
		Dim wretour As Integer
		Dim wtauxpart As Double
		Dim wcodjustif As Short
		Dim wamo, wremb, Wtwo, wfse1920 As String
		' Besides a selected beneficiary and CPS situation, the line needs a non-blank CCAM act
		' code; otherwise base and rate are zeroed.
		If structures_publiques_cartevitale.benec > 0 And structures_publiques_cps.situec > 0 And Trim(Strfse.facfse.wprestCCAM(indicework).wacteCCAM) <> "" Then
			' When element 0 of wdonneeforcee is set, the lookup is skipped and the stored rate is
			' kept. The "G" and "N" overrides below still apply.
			If Not Strfse.facfse.wprestCCAM(indicework).wdonneeforcee(0) Then
				' The justification code is compared as a string here ("1", "3"), while the NGAP
				' routine compares an integer.
				wamo = IIf(Strfse.facfse.wprestCCAM(indicework).wcodjustifccam = "1", "O", "N")
				Wtwo = IIf(Strfse.facfse.wprestCCAM(indicework).wcodjustifccam = "3" And Strfse.facfse.ident.actenouveaune = False, "O", "N")
				wremb = IIf(Strfse.facfse.ident.actenouveaune, "O", "N")
				' Not on the Boolean, stored in a String, gives "True" or "False", the same form
				' the NGAP routine passes.
				wfse1920 = Not Strfse.facfse.ident.actes_en_serie
				' Seeds the code passed to tauxremb. Val("3") gives 3, and an empty or non-numeric
				' code gives 0.
				wcodjustif = Val(Strfse.facfse.wprestCCAM(indicework).wcodjustifccam)
				' Unlike the NGAP path, the specialty always comes from CPS situation field 13,
				' the ALD argument is the invoice-level aldfse, coverage is read at dateActe, and
				' the coefficient is fixed at 1. The rate lands in wtauxremb; the complementary
				' share goes to a local that is not used afterwards.
				wretour = Tauremb.tauxremb(Val(structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_REGIME)), vbcartecps.typps, Val(structures_publiques_cps.situcps(structures_publiques_cps.situec).Fields(13)), interface_entree_vitale.voirald(structures_publiques_cartevitale.benec, structures_publiques_librairie.date_de_reference_AMO, dateActe) & VB6.Format(vbcartevitale.voirsitu(structures_publiques_cartevitale.benec, structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_SITUATION), structures_publiques_librairie.date_de_reference_AMO, dateActe), "0000"), Strfse.facfse.ident.aldfse, Strfse.facfse.ident.accfse, dateActe, Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(structures_publiques_cartevitale.VITALE.benef(structures_publiques_cartevitale.benec).Fields(structures_publiques_cartevitale.VITALE_DATE_NAISSANCE), 1, 4), Strfse.facfse.ident.datpres, Strfse.facfse.ident.datfse, structures_publiques_librairie.date_de_reference_AMO, wfse1920, Strfse.facfse.wprestCCAM(indicework).wacteCCAM, 1, structures_publiques_cartevitale.VITALE.assure.Fields(structures_publiques_cartevitale.VITALE_CODE_GESTION), wamo, Wtwo, wremb, Strfse.facfse.wprestCCAM(indicework).wtauxremb, wtauxpart, wcodjustif)
				' The justification code is written back only on success, as a string; for
				' example, 3 becomes "3". On failure the line keeps its previous code, and
				' whatever the call left in wtauxremb stays there.
				If wretour >= 0 Then Strfse.facfse.wprestCCAM(indicework).wcodjustifccam = CStr(wcodjustif)
			End If
			' As in the NGAP routine, "G" zeroes only the rate.
			If Strfse.facfse.wprestCCAM(indicework).wqualifdep = "G" Then
				Strfse.facfse.wprestCCAM(indicework).wtauxremb = 0
			End If
			' "N" zeroes both base and rate, overriding the lookup and any forced data.
			If Strfse.facfse.wprestCCAM(indicework).wqualifdep = "N" Then
				Strfse.facfse.wprestCCAM(indicework).wbaseremb = 0
				Strfse.facfse.wprestCCAM(indicework).wtauxremb = 0
			End If
		Else
			' Reached when no beneficiary or CPS situation is selected or the act code is blank,
			' so the line carries neither base nor rate.
			Strfse.facfse.wprestCCAM(indicework).wbaseremb = 0
			Strfse.facfse.wprestCCAM(indicework).wtauxremb = 0
		End If
	End Sub
End Module
