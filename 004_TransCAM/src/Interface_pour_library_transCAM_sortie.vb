' Copies the state of the care-sheet form Formsoin.FormSoin_Instance into the library's shared
' record TransCAM_Library.Strfse.facfse.ident before library calls, and copies library results
' back onto the form afterwards. The set_parametres_ routines form a chain:
' set_parametres_ligne_presta, set_parametres_voircompmutuelle140 and
' set_parametres_mise_en_forme_fse each call set_parametres_calcul_base_taux_remb, which in turn
' calls set_parametres_voir_situ_ald. Because of that chain, several fields are written twice from
' the same controls. The module also settles the ADR status held in statutAdr and adjusts the form
' to it, loads layout and colour settings from INI files into pfds, and drives card reading and
' the choice of a card situation. The routines share one form instance and one ident record, so a
' caller must fill the record before the library call that reads it.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports TransCAM_Library
Imports Teleservices

Module Interface_pour_library_transCAM_sortie
    ''' <summary>
    ''' Returns the code for the selected entry of Combonpj. With no selection the index -1 is
    ''' returned as it is. Otherwise the entry's item data is used, and an item data of 0 falls back
    ''' to the index: selected index 2 with item data 0 gives 2, while selected index 2 with item
    ''' data 5 gives 5.
    ''' </summary>
    Function getPieceJustificative() As Short
        If Formsoin.FormSoin_Instance.Combonpj.SelectedIndex > Formsoin.FormSoin_Instance.Combonpj.Items.Count Or Formsoin.FormSoin_Instance.Combonpj.SelectedIndex < 0 Then
            getPieceJustificative = Formsoin.FormSoin_Instance.Combonpj.SelectedIndex
        Else
            getPieceJustificative = CType(VB6.GetItemData(Formsoin.FormSoin_Instance.Combonpj, Formsoin.FormSoin_Instance.Combonpj.SelectedIndex), Short)
            If getPieceJustificative = 0 Then getPieceJustificative = Formsoin.FormSoin_Instance.Combonpj.SelectedIndex
        End If
    End Function

    ''' <summary>
    ''' Works in the reverse direction to the set_parametres_ routines, pushing library values back
    ''' onto the form. The justification combo is only moved to index 1 when the code is 1; any
    ''' other code leaves the current selection as it is.
    ''' </summary>
    Public Sub retourControleChampsFse()
        Formsoin.FormSoin_Instance.CASAME.Checked = TransCAM_Library.Strfse.facfse.ident.en_AME
        Formsoin.FormSoin_Instance.tpamo.Checked = TransCAM_Library.Strfse.facfse.ident.tpAmo_b
        Formsoin.FormSoin_Instance.tpcomp.Checked = TransCAM_Library.Strfse.facfse.ident.tpAmc_b
        Formsoin.FormSoin_Instance.DRE.Checked = TransCAM_Library.Strfse.facfse.ident.avec_DRE
        Formsoin.FormSoin_Instance._saiprescripteur_0.Text = TransCAM_Library.Strfse.facfse.ident.datpres
        If TransCAM_Library.Strfse.facfse.ident.code_piece_justificative = 1 Then
            Formsoin.FormSoin_Instance.Combonpj.SelectedIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' An empty string is passed to get_parcours_de_soins when no row of listmt is selected;
    ''' otherwise the displayed text of the selected row is passed.
    ''' </summary>
    Public Sub setParcoursDeListeMT()
        Dim selectedmt As String = ""
        If Formsoin.FormSoin_Instance.listmt.SelectedIndex > -1 Then selectedmt = Formsoin.FormSoin_Instance.listmt.GetItemText(Formsoin.FormSoin_Instance.listmt.SelectedItem)

        TransCAM_Library.Strfse.facfse.ident.parcours_de_soins = Interface_entree_librairie.get_parcours_de_soins(selectedmt)
    End Sub

    Public Sub set_parametres_ligne_presta()
        ' datfse is only overwritten when the text parses as a date; on bad or empty text it keeps
        ' its previous value, and date_fse_ok = False tells readers not to rely on it. The same
        ' pattern is repeated in set_parametres_recherche_acte and
        ' set_parametres_calcul_base_taux_remb.
        TransCAM_Library.Strfse.facfse.ident.date_fse_ok = IsDate(Formsoin.FormSoin_Instance.datefds.Text)
        If TransCAM_Library.Strfse.facfse.ident.date_fse_ok Then TransCAM_Library.Strfse.facfse.ident.datfse = CType(Formsoin.FormSoin_Instance.datefds.Text, Date)

        TransCAM_Library.Strfse.facfse.ident.en_AME = Formsoin.FormSoin_Instance.CASAME.Checked

        ' The ALD flag is stored as the string "O" or "N", not as a Boolean. alsacemoselle,
        ' fsevalid, accfse and matfse use the same encoding.
        If Formsoin.FormSoin_Instance.Check2.Checked Then TransCAM_Library.Strfse.facfse.ident.aldfse = "O" Else TransCAM_Library.Strfse.facfse.ident.aldfse = "N"

        TransCAM_Library.Strfse.facfse.ident.datpres = Formsoin.FormSoin_Instance._saiprescripteur_0.Text
        TransCAM_Library.Strfse.facfse.ident.tpAmo_b = Formsoin.FormSoin_Instance.tpamo.Checked
        TransCAM_Library.Strfse.facfse.ident.tpAmc_b = Formsoin.FormSoin_Instance.tpcomp.Checked

        TransCAM_Library.Strfse.facfse.ident.regime_accident_de_travail = Formsoin.FormSoin_Instance.regacc.Text

        ' This call rewrites datfse, aldfse and datpres from the same controls and adds the
        ' calculation fields, so both passes end with the same values.
        set_parametres_calcul_base_taux_remb()
    End Sub

    ''' <summary>
    ''' Fills only the date fields. SP_LostFocus calls it so that the library's lookup sees the date
    ''' currently typed in the form.
    ''' </summary>
    Public Sub set_parametres_recherche_acte()
        TransCAM_Library.Strfse.facfse.ident.date_fse_ok = IsDate(Formsoin.FormSoin_Instance.datefds.Text)
        If TransCAM_Library.Strfse.facfse.ident.date_fse_ok Then TransCAM_Library.Strfse.facfse.ident.datfse = CType(Formsoin.FormSoin_Instance.datefds.Text, Date)
    End Sub

    Public Sub set_parametres_calcul_base_taux_remb()
        ' Collects every field the library's base and rate calculation reads. recalcul_fse and
        ' chgdetfds_interface rely on it running before the amounts are recomputed.
        TransCAM_Library.Strfse.facfse.ident.actenouveaune = Formsoin.FormSoin_Instance.Check4.Checked
        TransCAM_Library.Strfse.facfse.ident.mode_degrade = Formsoin.FormSoin_Instance._mdfse_2.Checked
        TransCAM_Library.Strfse.facfse.ident._100_medecin_sncf = Formsoin.FormSoin_Instance.Check3.Checked
        TransCAM_Library.Strfse.facfse.ident.actionprevention = Formsoin.FormSoin_Instance.checkPrevention.Checked
        If Formsoin.FormSoin_Instance.alsacemosnew.Checked Then TransCAM_Library.Strfse.facfse.ident.alsacemoselle = "O" Else TransCAM_Library.Strfse.facfse.ident.alsacemoselle = "N"

        ' The selected index is passed as it is, so -1 reaches selectSpecialitePrescripteurSNCF
        ' when no speciality is selected.
        selectSpecialitePrescripteurSNCF(Formsoin.FormSoin_Instance.speciaprescrip.SelectedIndex)

        ' encoursxml is a module-level variable declared outside this module; its current value is
        ' copied into the record on each call.
        TransCAM_Library.Strfse.facfse.ident.encoursXml = encoursxml

        TransCAM_Library.Strfse.facfse.ident.date_fse_ok = IsDate(Formsoin.FormSoin_Instance.datefds.Text)
        If TransCAM_Library.Strfse.facfse.ident.date_fse_ok Then TransCAM_Library.Strfse.facfse.ident.datfse = CType(Formsoin.FormSoin_Instance.datefds.Text, Date)

        If Formsoin.FormSoin_Instance.Check2.Checked Then TransCAM_Library.Strfse.facfse.ident.aldfse = "O" Else TransCAM_Library.Strfse.facfse.ident.aldfse = "N"
        TransCAM_Library.Strfse.facfse.ident.datpres = Formsoin.FormSoin_Instance._saiprescripteur_0.Text

        ' Nested here so that every caller of the calculation routine also refreshes the card-mode
        ' and series flags.
        set_parametres_voir_situ_ald()

        ' The flag is read from casParticuliersFrm, and the form's notice label is shown or hidden
        ' to match it on each call.
        TransCAM_Library.Strfse.facfse.ident.victimeAttentat = casParticuliersFrm.victimeAttentat
        Formsoin.FormSoin_Instance.UtiliseAttentatText.Visible = TransCAM_Library.Strfse.facfse.ident.victimeAttentat
    End Sub

    Public Sub set_parametres_voir_situ_ald()
        ' The mode flags come from individual buttons of the option arrays: mdfse(4) for fseTLA
        ' and signature140(2) for mode_desynchro.
        TransCAM_Library.Strfse.facfse.ident.fseTLA = Formsoin.FormSoin_Instance.mdfse(4).Checked
        TransCAM_Library.Strfse.facfse.ident.fsesansvitale = Formsoin.FormSoin_Instance.fsessvitale.Checked
        If Formsoin.FormSoin_Instance.fsevalid.Checked Then TransCAM_Library.Strfse.facfse.ident.fsevalid = "O" Else TransCAM_Library.Strfse.facfse.ident.fsevalid = "N"
        ' The main form's Vitale timer is handed to the library by reference, so the library can
        ' use the same timer object as the main form.
        TransCAM_Library.Strfse.facfse.ident.timerLectureVitale = frmMain.fMainForm.timervitale

        TransCAM_Library.Strfse.facfse.ident.actes_en_serie = Formsoin.FormSoin_Instance.actserie.Checked
        TransCAM_Library.Strfse.facfse.ident.mode_desynchro = Formsoin.FormSoin_Instance.signature140(2).Checked
    End Sub

    ''' <summary>
    ''' Copies the coverage and AMO/AMC flags, then calls the calculation routine, which also
    ''' refreshes the date and ALD fields.
    ''' </summary>
    Public Sub set_parametres_voircompmutuelle140()
        TransCAM_Library.Strfse.facfse.ident.tpAmo_b = Formsoin.FormSoin_Instance.tpamo.Checked
        TransCAM_Library.Strfse.facfse.ident.tpAmc_b = Formsoin.FormSoin_Instance.tpcomp.Checked
        TransCAM_Library.Strfse.facfse.ident.avec_DRE = Formsoin.FormSoin_Instance.DRE.Checked
        TransCAM_Library.Strfse.facfse.ident.en_AME = Formsoin.FormSoin_Instance.CASAME.Checked
        TransCAM_Library.Strfse.facfse.ident.en_dreSsFse = Formsoin.FormSoin_Instance.dressfse.Checked

        TransCAM_Library.Strfse.facfse.ident.regime_accident_de_travail = Formsoin.FormSoin_Instance.regacc.Text

        TransCAM_Library.Strfse.facfse.ident.top_m_b = Formsoin.FormSoin_Instance.TopM.Checked
        TransCAM_Library.Strfse.facfse.ident.en_CMU = Formsoin.FormSoin_Instance.CMU.Checked

        TransCAM_Library.Strfse.facfse.ident.encoursXml = encoursxml

        set_parametres_calcul_base_taux_remb()
    End Sub

    Public Sub set_parametres_mise_en_forme_fse()
        ' setParcoursDeListeMT runs first so that parcours_de_soins is set before the remaining
        ' fields. After that, set_parametres_calcul_base_taux_remb refreshes the calculation
        ' fields, and the rest of the record is copied from the form.
        setParcoursDeListeMT()

        set_parametres_calcul_base_taux_remb()
        TransCAM_Library.Strfse.facfse.ident.numeroadherentmutuelle = Formsoin.FormSoin_Instance.noadh.Text
        TransCAM_Library.Strfse.facfse.ident.nomOriente = Formsoin.FormSoin_Instance.nomoriente.Text
        TransCAM_Library.Strfse.facfse.ident.prenomOriente = Formsoin.FormSoin_Instance.prenomoriente.Text
        ' titre_medecin is always reset to False here, whatever value it held before.
        TransCAM_Library.Strfse.facfse.ident.titre_medecin = False
        TransCAM_Library.Strfse.facfse.ident.tpAmo_b = Formsoin.FormSoin_Instance.tpamo.Checked
        TransCAM_Library.Strfse.facfse.ident.tpAmc_b = Formsoin.FormSoin_Instance.tpcomp.Checked
        TransCAM_Library.Strfse.facfse.ident.avec_DRE = Formsoin.FormSoin_Instance.DRE.Checked
        TransCAM_Library.Strfse.facfse.ident.en_AME = Formsoin.FormSoin_Instance.CASAME.Checked
        TransCAM_Library.Strfse.facfse.ident.en_CMU = Formsoin.FormSoin_Instance.CMU.Checked
        TransCAM_Library.Strfse.facfse.ident.en_SMG = Formsoin.FormSoin_Instance.CheckSMG.Checked
        TransCAM_Library.Strfse.facfse.ident.en_dreSsFse = Formsoin.FormSoin_Instance.dressfse.Checked
        TransCAM_Library.Strfse.facfse.ident.prescription_medecin_sncf = Formsoin.FormSoin_Instance.Check5.Checked
        TransCAM_Library.Strfse.facfse.ident.avance_de_frais = Formsoin.FormSoin_Instance.decavf.Checked
        ' top_m receives the checkbox's caption text, while top_m_b on the next assignment
        ' receives its checked state.
        TransCAM_Library.Strfse.facfse.ident.top_m = Formsoin.FormSoin_Instance.TopM.Text

        TransCAM_Library.Strfse.facfse.ident.top_m_b = Formsoin.FormSoin_Instance.TopM.Checked
        TransCAM_Library.Strfse.facfse.ident.en_accident_de_travail = Formsoin.FormSoin_Instance.Check1(1).Checked

        TransCAM_Library.Strfse.facfse.ident.regime_accident_de_travail = Formsoin.FormSoin_Instance.regacc.Text

        TransCAM_Library.Strfse.facfse.ident.caisse_accident_de_travail = Formsoin.FormSoin_Instance.caisseacc.Text
        TransCAM_Library.Strfse.facfse.ident.centre_accident_de_travail = Formsoin.FormSoin_Instance.centacc.Text
        TransCAM_Library.Strfse.facfse.ident.origine_prescription = casParticuliersFrm.OriginePrescription

        TransCAM_Library.Strfse.facfse.ident.fsesansvitale = Formsoin.FormSoin_Instance.fsessvitale.Checked

        ' The value may be -1 when nothing is selected in Combonpj (see getPieceJustificative).
        TransCAM_Library.Strfse.facfse.ident.code_piece_justificative = getPieceJustificative()

        TransCAM_Library.Strfse.facfse.ident.origine_piece_justificative = Formsoin.FormSoin_Instance.origpj.Text
        TransCAM_Library.Strfse.facfse.ident.date_piece_justificative = Formsoin.FormSoin_Instance.datepj.Text
        ' The three mode flags are read from separate option buttons, signature140(1), mdfse(0)
        ' and _mdfse_1. Each is copied as it stands.
        TransCAM_Library.Strfse.facfse.ident.mode_normal = Formsoin.FormSoin_Instance.signature140(1).Checked
        TransCAM_Library.Strfse.facfse.ident.mode_securisee = Formsoin.FormSoin_Instance.mdfse(0).Checked
        TransCAM_Library.Strfse.facfse.ident.mode_sansVitale = Formsoin.FormSoin_Instance._mdfse_1.Checked

        TransCAM_Library.Strfse.facfse.ident.rpps_prescripteur = Formsoin.FormSoin_Instance.Check6.Checked

        TransCAM_Library.Strfse.facfse.ident.liste_medecin_traitant_text = Formsoin.FormSoin_Instance.listmt.Text

        ' The flag depends on the exact caption of Label27. Under Option Compare Text the
        ' comparison ignores case, but any other wording set elsewhere makes utiliseCaisseAt True.
        If Formsoin.FormSoin_Instance.Label27.Text = "Caisse en carte" Then
            TransCAM_Library.Strfse.facfse.ident.utiliseCaisseAt = False
        Else
            TransCAM_Library.Strfse.facfse.ident.utiliseCaisseAt = True
        End If

        TransCAM_Library.Strfse.facfse.ident.premiersSoins = Formsoin.FormSoin_Instance.prems.Checked
        TransCAM_Library.Strfse.facfse.ident.patientmedecinreferent = Formsoin.FormSoin_Instance.conventionreferentnew.Checked


        ' The visibility of the parcours panel is passed on, so the library knows whether those
        ' controls were on screen.
        TransCAM_Library.Strfse.facfse.ident.panelParcoursVisible = Formsoin.FormSoin_Instance.Panelparcours.Visible

        TransCAM_Library.Strfse.facfse.ident.autreMedecinTraitant = Formsoin.FormSoin_Instance.Checkdeclmt.Checked
        TransCAM_Library.Strfse.facfse.ident.jeSuisMedecinTraitant = Formsoin.FormSoin_Instance.Checkjemt.Checked

        ' Only whether SMGMT holds a numeric text is recorded, not its value. An empty field gives
        ' False.
        TransCAM_Library.Strfse.facfse.ident.montant_prise_en_charge_renseigne = IsNumeric(Formsoin.FormSoin_Instance.SMGMT.Text)
    End Sub


    Public Sub set_parametres_rtf()
        ' Starts with the card-mode and series flags, then adds the prescriber, accident and
        ' maternity fields.
        set_parametres_voir_situ_ald()
        TransCAM_Library.Strfse.facfse.ident.nomprescrip = Formsoin.FormSoin_Instance._combosaiprescripteur_1.Text
        TransCAM_Library.Strfse.facfse.ident.idprescripteur = Formsoin.FormSoin_Instance._saiprescripteur_2.Text

        If Formsoin.FormSoin_Instance.Check1(0).Checked Then TransCAM_Library.Strfse.facfse.ident.accfse = "O" Else TransCAM_Library.Strfse.facfse.ident.accfse = "N"
        TransCAM_Library.Strfse.facfse.ident.en_accident_de_travail = Formsoin.FormSoin_Instance.Check1(1).Checked
        If Formsoin.FormSoin_Instance.Check2.Checked Then TransCAM_Library.Strfse.facfse.ident.aldfse = "O" Else TransCAM_Library.Strfse.facfse.ident.aldfse = "N"
        TransCAM_Library.Strfse.facfse.ident.actenouveaune = Formsoin.FormSoin_Instance.Check4.Checked
        TransCAM_Library.Strfse.facfse.ident.actionprevention = Formsoin.FormSoin_Instance.checkPrevention.Checked

        ' One date field serves both cases: the maternity date when mater is checked, otherwise
        ' the accident date.
        If Formsoin.FormSoin_Instance.mater.Checked Then
            TransCAM_Library.Strfse.facfse.ident.dateaccmat = Formsoin.FormSoin_Instance.datmat.Text
        Else
            TransCAM_Library.Strfse.facfse.ident.dateaccmat = Formsoin.FormSoin_Instance.dateacc.Text
        End If
        ' The mutual contract is taken from the idmut text box into the nested cc member.
        TransCAM_Library.Strfse.facfse.ident.cc.contrat = Formsoin.FormSoin_Instance.idmut.Text
        If Formsoin.FormSoin_Instance.mater.Checked Then TransCAM_Library.Strfse.facfse.ident.matfse = "O" Else TransCAM_Library.Strfse.facfse.ident.matfse = "N"
    End Sub

    Public Sub retour_reimpression_fse()
        ' The recordset is empty when EOF and BOF are both true; the insured name box is then
        ' cleared instead of being filled.
        If Vitale_declaration.dyna_patient.EOF And Vitale_declaration.dyna_patient.BOF Then
            Formsoin.FormSoin_Instance.r(2).Text = ""
        Else
            ' Trim removes the joining space when either part is empty, so a surname alone shows
            ' without a trailing blank.
            Formsoin.FormSoin_Instance.r(2).Text = Trim(TransCAM_Library.Strfse.facfse.ident.nom_assure & " " & TransCAM_Library.Strfse.facfse.ident.prenom_assure)
        End If
        ' The Date value is converted implicitly to text under Option Strict Off, using the
        ' current culture's date format.
        Formsoin.FormSoin_Instance.datefds.Text = TransCAM_Library.Strfse.facfse.ident.datfse
        ' The total is shown with two decimals in the current culture, for example 12.5 becomes
        ' "12.50", or "12,50" where the comma is the separator.
        Formsoin.FormSoin_Instance.c(5).Text = TransCAM_Library.Strfse.facfse.ident.mttotal.ToString("0.00")
    End Sub
    Public Sub set_parametres_reimpression_fse()
        ' Inverse of retour_reimpression_fse: the names and total shown on the form are written
        ' back before reprinting.
        TransCAM_Library.Strfse.facfse.ident.prenom_assure = Formsoin.FormSoin_Instance.prenomass.Text
        TransCAM_Library.Strfse.facfse.ident.nom_assure = Formsoin.FormSoin_Instance.nomass.Text
        TransCAM_Library.Strfse.facfse.ident.nomOriente = Formsoin.FormSoin_Instance.nomoriente.Text
        TransCAM_Library.Strfse.facfse.ident.prenomOriente = Formsoin.FormSoin_Instance.prenomoriente.Text
        ' Dots and commas are turned into the current culture's decimal separator so an amount
        ' such as "12.50" or "12,50" converts as 12.5. Non-numeric text throws.
        TransCAM_Library.Strfse.facfse.ident.mttotal = CType(Formsoin.FormSoin_Instance.c(5).Text.Replace(",", ".").Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Double)
        ' Entries 0 to 15 of croix_a_imprimer map one to one to checkboxes S0 to S15.
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(0) = Formsoin.FormSoin_Instance.S0.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(1) = Formsoin.FormSoin_Instance.S1.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(2) = Formsoin.FormSoin_Instance.S2.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(3) = Formsoin.FormSoin_Instance.S3.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(4) = Formsoin.FormSoin_Instance.S4.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(5) = Formsoin.FormSoin_Instance.S5.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(6) = Formsoin.FormSoin_Instance.S6.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(7) = Formsoin.FormSoin_Instance.S7.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(8) = Formsoin.FormSoin_Instance.S8.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(9) = Formsoin.FormSoin_Instance.S9.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(10) = Formsoin.FormSoin_Instance.S10.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(11) = Formsoin.FormSoin_Instance.S11.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(12) = Formsoin.FormSoin_Instance.S12.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(13) = Formsoin.FormSoin_Instance.S13.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(14) = Formsoin.FormSoin_Instance.S14.Checked
        TransCAM_Library.Strfse.facfse.ident.croix_a_imprimer(15) = Formsoin.FormSoin_Instance.S15.Checked
    End Sub


    ''' <summary>
    ''' Builds a new structure on each call from the form's settlement controls; nothing in the
    ''' ident record is changed.
    ''' </summary>
    Public Function getParametresSauvegardeReglement() As TransCAM_Library.structures_publiques_librairie.parametresSauvegardeReglement
        Dim resultats As New TransCAM_Library.structures_publiques_librairie.parametresSauvegardeReglement

        ' CheckState is stored rather than Checked, so an indeterminate box is kept distinct from
        ' a cleared one.
        resultats.tpAmo = Formsoin.FormSoin_Instance.tpamo.CheckState
        resultats.tpComp = Formsoin.FormSoin_Instance.tpcomp.CheckState
        resultats.reference = Formsoin.FormSoin_Instance.Text1.Text
        ' The full name has the form "A B(C)": the trimmed t(2) and t(3), then the trimmed usual
        ' name of the first beneficiary row in brackets, with no space before the bracket.
        resultats.nomCompletPatient = Trim(Formsoin.FormSoin_Instance.t(2).Text) & " " & Trim(Formsoin.FormSoin_Instance.t(3).Text) & "(" & Trim(VITALE.benef(1).Fields(VITALE_NOM_USUEL)) & ")"
        resultats.libelleBanque = Formsoin.FormSoin_Instance.Combobanque.Text
        resultats.typeReglement = Formsoin.FormSoin_Instance.Combotiers.Text
        resultats.regime = Formsoin.FormSoin_Instance.regime.Text
        resultats.caisse = Formsoin.FormSoin_Instance.caisse.Text
        resultats.centre = Formsoin.FormSoin_Instance.centre.Text
        resultats.dateFeuilleDeSoins = Formsoin.FormSoin_Instance.datefds.Text
        getParametresSauvegardeReglement = resultats
    End Function

    ''' <summary>
    ''' Clears List1, then refills it in the library's order from getListeActesSpecialite(False), so
    ''' nothing from the previous list is kept.
    ''' </summary>
    Public Sub ajoute_acte_saisie_et_prix_liste()
        Dim resultats As System.Collections.Generic.List(Of String)
        Dim i As Integer

        Formsoin.FormSoin_Instance.List1.Items.Clear()
        resultats = TransCAM_Library.Interface_entree_librairie.getListeActesSpecialite(False)
        For i = 0 To resultats.Count - 1
            Formsoin.FormSoin_Instance.List1.Items.Add(resultats(i))
        Next
    End Sub


    ''' <summary>
    ''' Settles statutAdr and sets the ADR flags and controls to match. It returns False only when
    ''' pourDegrade is False and the card is in opposition, after warning the user; every other path
    ''' returns True.
    ''' </summary>
    Public Function gererADR(pourDegrade As Boolean) As Boolean
        ' A query still running is stopped and counted as not launched, so the code below clears
        ' the ADR flags for it.
        If statutAdr = statutAdrType.EnCoursDExecution Then
            Teleservices.accesAdr.killAdrProcess()
            statutAdr = statutAdrType.NonLancé
        End If
        If Not pourDegrade Then
            ' In degraded mode an opposition does not block. The status is left as it is and
            ' reaches the ElseIf branch at the end.
            If statutAdr = statutAdrType.EnOpposition Then
                MessageBox.Show("Carte Vitale en opposition!" & vbCrLf & "Veuillez réaliser la feuille de soin en mode dégradé")
                gererADR = False
                Exit Function
            End If
        End If
        ' A status awaiting the user's choice is settled here: any difference the user chose to use
        ' makes it Succès, otherwise RefuséParUtilisateur, which clears the ADR flags below.
        If statutAdr = statutAdrType.EnChoixUtilisateur Then
            ' useDifferencesAt is not read from differencesAdrFrm like the other four flags.
            If differencesAdrFrm.useDifferencesGenerales Or differencesAdrFrm.useDifferencesMutuelle Or differencesAdrFrm.useDifferencesCouverture Or useDifferencesAt Or differencesAdrFrm.useDifferencesAssuranceMaladie Then
                statutAdr = statutAdrType.Succès
            Else
                statutAdr = statutAdrType.RefuséParUtilisateur
            End If
        End If

        ' Both ADR flags and the notice label are cleared for error, not-launched and refused
        ' statuses. Other statuses leave the flags as they were.
        If statutAdr = statutAdrType.EnErreur Or statutAdr = statutAdrType.NonLancé Or statutAdr = statutAdrType.RefuséParUtilisateur Then
            TransCAM_Library.Strfse.facfse.ident.avecAdr = False
            TransCAM_Library.Strfse.facfse.ident.avecAdrMutuelle = False
            Formsoin.FormSoin_Instance.UtiliseAdrText.Visible = False
        End If


        ' ADR data is applied only on success, and outside degraded mode only when nbforcageFACAMO
        ' is 0. For example, pourDegrade False, Succès and nbforcageFACAMO 2 skip both branches
        ' and leave the flags untouched. With pourDegrade True the condition reduces to the status
        ' alone.
        If statutAdr = statutAdrType.Succès And (TransCAM_Library.Strfse.facfse.ident.nbforcageFACAMO = 0 Or pourDegrade) Then
            ' The other accepted differences also lead to Succès but do not set avecAdr here; only
            ' the Assurance Maladie differences do.
            If differencesAdrFrm.useDifferencesAssuranceMaladie Then
                ' When ADR supplies a presentation code, it replaces the justification fields, so
                ' those three controls are disabled to stop the user entering a conflicting value.
                If ADR_codePresentationSupportAmo.Length > 0 Then
                    TransCAM_Library.Strfse.facfse.ident.naturePieceJointeAdr = ADR_codePresentationSupportAmo
                    Formsoin.FormSoin_Instance.Combonpj.Enabled = False
                    Formsoin.FormSoin_Instance.datepj.Enabled = False
                    Formsoin.FormSoin_Instance.origpj.Enabled = False
                End If
                TransCAM_Library.Strfse.facfse.ident.avecAdr = True
                Formsoin.FormSoin_Instance.UtiliseAdrText.Visible = True
                Dim apcv_string As String = ""
                If TransCAM_Library.Strfse.facfse.ident.avecAPCV Then
                    apcv_string = "APCV / "
                End If
                ' avecAdrMutuelle is set elsewhere and only chooses the notice wording here, "APCV
                ' / " being prefixed when avecAPCV is set.
                If TransCAM_Library.Strfse.facfse.ident.avecAdrMutuelle Then
                    Formsoin.FormSoin_Instance.UtiliseAdrText.Text = apcv_string + "Le service ADR est utilisé pour la réalisation d'une facture (AMO + AMC)"
                Else
                    Formsoin.FormSoin_Instance.UtiliseAdrText.Text = apcv_string + "Le service ADR est utilisé pour la réalisation d'une facture (AMO uniquement)"
                End If

                ' With no existing declaration reported by ADR, the form is forced to "no doctor"
                ' and both other doctor boxes are cleared.
                If Not ADR_existenceDeclarationMedecinTraitant Then
                    Formsoin.FormSoin_Instance.Checkpasmt.Checked = True
                    Formsoin.FormSoin_Instance.Checkdeclmt.Checked = False
                    Formsoin.FormSoin_Instance.Checkjemt.Checked = False
                End If
            End If
        ElseIf (pourDegrade) Then
            Formsoin.FormSoin_Instance.UtiliseAdrText.Visible = False
            Formsoin.FormSoin_Instance.Combonpj.Enabled = True
            Formsoin.FormSoin_Instance.datepj.Enabled = True
            Formsoin.FormSoin_Instance.origpj.Enabled = True
        End If
        gererADR = True
    End Function


    ''' <summary>
    ''' Reloads the detail line first; the parcours refresh and recalculation run only when
    ''' ps_concerne_parcours returns True.
    ''' </summary>
    Public Sub chgdetfds_interface(ByVal indlig As Integer)

        chg_det_fds(indlig)
        If ps_concerne_parcours() Then
            Formsoin.FormSoin_Instance.gereaffichageparcours(0, False)
            Formsoin.FormSoin_Instance.geretopparcours()
            ' The calculation fields are refreshed from the form before recalcul_fse, so the
            ' amounts use the parcours display just updated.
            set_parametres_calcul_base_taux_remb()

            recalcul_fse()
            Formsoin.FormSoin_Instance.voirenregpartiel()
        End If
    End Sub

    Public Sub apres_chargement_praticien()
        ' Field 13 of the current situation situcps(situec) is compared as text. Only values from
        ' "37" to "40" leave tnatb as it is; "50" and all other values hide it.
        Select Case CType(situcps(situec).Fields(13), String)
            Case "50" 'NDH
                frmMain.fMainForm.tnatb.Visible = False
            Case "37" To "40"
                'infirmier : on reste en natb
            Case Else
                frmMain.fMainForm.tnatb.Visible = False
        End Select

    End Sub


    ''' <summary>
    ''' forme is late bound and must expose Combo1. On Error Resume Next skips any failing step, so
    ''' the combo can be left empty or partly filled without an error reaching the caller.
    ''' </summary>
    Public Sub chargercombolibellesvitale(ByRef forme As Object, ByRef regime As String)

        On Error Resume Next
        forme.Combo1.items.clear()
        Dim cpas As New List(Of String)
        cpas = TransCAM_Library.interface_entree_vitale.getListeLibelleVitale(regime)
        Dim i As Integer

        For i = 0 To cpas.Count - 1
            forme.Combo1.items.add(cpas(i))
        Next

    End Sub

    ''' <summary>
    ''' Refreshes the FSE date before the library lookup. The field is repainted with the configured
    ''' colours only when forclost is 0. The Boolean result is returned as Short through implicit
    ''' conversion, so True gives -1 and False gives 0.
    ''' </summary>
    Public Function SP_LostFocus(ByRef SPField As System.Windows.Forms.RichTextBox, ByRef SP_Value As String, ByRef indicesaisie As Short) As Short
        set_parametres_recherche_acte()
        Dim reussi As Boolean = SP_LostFocus_librairie(SP_Value, indicesaisie)
        If Teleservices.Vitale_declaration.forclost = 0 Then
            SPField.BackColor = System.Drawing.ColorTranslator.FromOle(pfds.couleurpp)
            SPrest.AfficherChampSaisie(SP_Value, SPField, 0, pfds.couleurzs)
        End If

        SP_LostFocus = reussi
    End Function

    ''' <summary>
    ''' Reads the per-speciality section "specia" &amp; wspecia of fisisoinini, then the "general"
    ''' section of tcecini. GetPrivateProfileString returns the number of characters copied, and
    ''' Left cuts the padded buffer to that length. Val gives 0 for a missing or non-numeric entry.
    ''' </summary>
    Public Sub initparfds_interface()
        Dim Buffer As String
        Dim USize As Integer
        Dim ind As Short

        Buffer = Space(255)
        USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "couleurpg", "", Buffer, 250, fisisoinini)
        pfds.couleurpg = Val(Trim(Left(Buffer, USize)))

        Buffer = Space(255)
        USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "couleurpp", "", Buffer, 250, fisisoinini)
        pfds.couleurpp = Val(Trim(Left(Buffer, USize)))

        Buffer = Space(255)
        USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "couleurpl", "", Buffer, 250, fisisoinini)
        ' A missing or zero couleurpl falls back to couleurpp, so it must be read after couleurpp.
        If Val(Trim(Left(Buffer, USize))) = 0 Then
            pfds.couleurpl = pfds.couleurpp
        Else
            pfds.couleurpl = Val(Trim(Left(Buffer, USize)))
        End If

        USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "couleurzs", "12648447", Buffer, 250, fisisoinini)
        pfds.couleurzs = Val(Trim(Left(Buffer, USize)))

        Buffer = Space(255)
        ' The default " " is trimmed away, so a missing title ends up as an empty string.
        USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "titregeneral", " ", Buffer, 250, fisisoinini)
        pfds.titregeneral = Trim(Left(Buffer, USize))

        Buffer = Space(255)
        USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "nbligs1", "", Buffer, 250, fisisoinini)
        pfds.nbligs1 = Val(Trim(Left(Buffer, USize)))

        ' The line count is capped at 13 with a message; for example a configured value of 15 is
        ' reported and stored as 13.
        maxieligec = 13
        If pfds.nbligs1 > maxieligec Then
            MsgBox("Nombre de lignes affichées trop grand : " & pfds.nbligs1 & " (maxi" & maxieligec & ")")
            pfds.nbligs1 = maxieligec
        End If

        ' pfds.Initialize runs before the pan, pan1 and pan2 arrays are filled below.
        pfds.Initialize()
        ' Keys pan0 to pan7 and the matching tit, gau, hau, lar and top keys fill pan(0) to
        ' pan(7). A missing pan key defaults to "0".
        ind = 0
        Do
            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "pan" & Trim(Str(ind)), "0", Buffer, 250, fisisoinini)
            pfds.pan(ind).prespan = Trim(Left(Buffer, USize))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "tit" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan(ind).titpan = Trim(Left(Buffer, USize))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "gau" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan(ind).gauche = Val(Trim(Left(Buffer, USize)))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "hau" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan(ind).hauteur = Val(Trim(Left(Buffer, USize)))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "lar" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan(ind).largeur = Val(Trim(Left(Buffer, USize)))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "top" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan(ind).haut = Val(Trim(Left(Buffer, USize)))

            ind = ind + 1
        Loop While (ind <= 7)

        ' Keys numbered 11 to 14 fill pan1(0) to pan1(3) through ind - 11; the values are
        ' converted to Short.
        ind = 11
        Do
            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "pan" & Trim(Str(ind)), "0", Buffer, 250, fisisoinini)
            pfds.pan1(ind - 11).prespan = Trim(Left(Buffer, USize))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "tit" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan1(ind - 11).titpan = Trim(Left(Buffer, USize))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "gau" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan1(ind - 11).gauche = CType(Val(Trim(Left(Buffer, USize))), Short)

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "hau" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan1(ind - 11).hauteur = CType(Val(Trim(Left(Buffer, USize))), Short)

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "lar" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan1(ind - 11).largeur = CType(Val(Trim(Left(Buffer, USize))), Short)

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "top" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan1(ind - 11).haut = CType(Val(Trim(Left(Buffer, USize))), Short)

            ind = ind + 1
        Loop While (ind <= 14)

        ' Keys numbered 51 to 55 fill pan2(0) to pan2(4) through ind - 51.
        ind = 51
        Do
            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "pan" & Trim(Str(ind)), "0", Buffer, 250, fisisoinini)
            pfds.pan2(ind - 51).prespan = Trim(Left(Buffer, USize))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "tit" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan2(ind - 51).titpan = Trim(Left(Buffer, USize))

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "gau" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan2(ind - 51).gauche = CType(Val(Trim(Left(Buffer, USize))), Short)

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "hau" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan2(ind - 51).hauteur = CType(Val(Trim(Left(Buffer, USize))), Short)

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "lar" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan2(ind - 51).largeur = CType(Val(Trim(Left(Buffer, USize))), Short)

            Buffer = Space(255)
            USize = DeclareCS32.GetPrivateProfileString("specia" & TransCAM_Library.Declarat.wspecia, "top" & Trim(Str(ind)), "", Buffer, 250, fisisoinini)
            pfds.pan2(ind - 51).haut = CType(Val(Trim(Left(Buffer, USize))), Short)

            TransCAM_Library.Declarat.emissionps = -1
            ind = ind + 1
        Loop While (ind <= 55)
        Buffer = Space(255)
        ' Each of the four window sizes defaults to 10000 when the key is missing from tcecini.
        USize = DeclareCS32.GetPrivateProfileString("general", "largeurrfsoin", "10000", Buffer, 250, tcecini)
        largeurrfsoin = Val(Trim(Left(Buffer, USize)))

        Buffer = Space(255)
        USize = DeclareCS32.GetPrivateProfileString("general", "largeurvfsoin", "10000", Buffer, 250, tcecini)
        largeurvfsoin = Val(Trim(Left(Buffer, USize)))

        Buffer = Space(255)
        USize = DeclareCS32.GetPrivateProfileString("general", "hauteurrfsoin", "10000", Buffer, 250, tcecini)
        hauteurrfsoin = Val(Trim(Left(Buffer, USize)))

        Buffer = Space(255)
        USize = DeclareCS32.GetPrivateProfileString("general", "hauteurvfsoin", "10000", Buffer, 250, tcecini)
        hauteurvfsoin = Val(Trim(Left(Buffer, USize)))

    End Sub
    Public Sub recalcul_fse()
        ' The third argument is True only when the regime text is exactly "08".
        recalculMontantsFse(Formsoin.FormSoin_Instance.tpamo.Checked, Formsoin.FormSoin_Instance.tpcomp.Checked, Formsoin.FormSoin_Instance.regacc.Text = "08")
    End Sub

    Public Sub demande_lire_cps2(Optional ByVal pourRemplacant As Boolean = False)
        Dim ncps As Short
        Dim emiss As Boolean

        ' With no reader installed, the user is told and nothing is read.
        If TransCAM_Library.Declarat.pasdelecteur Then
            MsgBox("Mais il n'y a pas de lecteur installé sur ce poste !")
            Exit Sub
        End If

        ' A read already in progress (Vitale, CPS or a previous CPS2 request) makes the call
        ' return silently.
        If enlecturevit Or enlecturecps Or TransCAM_Library.Declarat.pasdelecteur Or enlecturecps2 Then Exit Sub

        ' The PIN dialog is shown unless codepinlecteur is 1 in tcecini; a missing key reads as 0,
        ' so the dialog is shown.
        codepinlecteur = DeclareCS32.GetPrivateProfileInt("general", "codepinlecteur", 0, tcecini)

        If (Not (codepinlecteur = 1)) And (Not (TransCAM_Library.Declarat.pasdelecteur)) Then
            Call New fcodepin2().ShowDialog()
        End If

        Interface_entree_cps.lire_carte_ps2(frmMain.fMainForm.Timercps2, emiss)
        ' The library leaves indbcps one past the last situation it read from the card.
        ncps = structures_publiques_cps.indbcps - 1
        ' The situation choice is offered only after a successful read with at least two
        ' situations. For example, indbcps 3 gives ncps 2 and opens the dialog, while indbcps 2
        ' gives ncps 1 and does not.
        If emiss And ncps >= 2 Then
            Dim choix As New choixsitucps2
            choix.pourRemplacant = pourRemplacant
            choix.ShowDialog()
        End If
    End Sub

    Public Sub gerer_le_medecin_traitant(possedeUnMedecinTraitant As Boolean)
        Dim noma, prena As String
        If possedeUnMedecinTraitant Then
            If jesuismedecintraitantdanslabase() Then
                Formsoin.FormSoin_Instance.Checkjemt.CheckState = CheckState.Checked
            Else
                noma = ""
                prena = ""
                ' The name boxes are filled only when autremedecintraitant finds a doctor. The
                ' declaration box is checked even when no name was found.
                If autremedecintraitant(noma, prena) Then
                    Formsoin.FormSoin_Instance.nomoriente.Text = noma
                    Formsoin.FormSoin_Instance.prenomoriente.Text = prena
                End If
                Formsoin.FormSoin_Instance.Checkdeclmt.CheckState = CheckState.Checked
            End If
        Else
            structures_publiques_librairie.interface_librairie.reinitparcours()
        End If
    End Sub


End Module
