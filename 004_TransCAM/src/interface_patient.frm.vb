' Lists patients from the patient table, loads a chosen patient into an indexed array of text
' boxes, check boxes and a combo, validates edits, writes them back, deletes patients, and creates
' new ones through a dialog that can pull data from an ADR lookup. All database work goes through
' the shared recordset Vitale_declaration.dyna_patient. chglispat, clicklist and ok_choix_patient
' each reopen it with db_dyna_patient, and maj_donnees_patient and charger_donnees_patient_tla act
' on its current record, so each works on whichever query ran last. The gmanuelle modpatient,
' suppatient and noupatient flags record the form's mode. ok_choix_patient hands the chosen
' patient to Formsoin and can load TLA context and coverage periods there.
Option Compare Text
Option Strict Off
Option Explicit On
Imports TransCAM.structures_publiques_cartevitale
Imports Teleservices
Imports TransCAM_Library
Partial Friend Class frmpatient
    Inherits System.Windows.Forms.Form

    ' The patients listed when the form opens; what fills the boxes from then on is the user's.
    Private Sub frmpatient_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        chglispat()
        ' The flag is lowered only once chglispat has filled the list.
        isLoadingPatientInfos = False
    End Sub

    ''' <summary>
    ''' Runs on every selection change. Boxes 0 to 27 are emptied first, so a field that is null in
    ''' the new row does not keep the previous patient's value. The selected item's ItemData, the
    ''' identifiant stored by chglispat, drives a fresh query that replaces whatever dyna_patient
    ''' held. modpatient at -1 with the other two flags at 0 marks edit mode; modifier_Click puts
    ''' all three back to 0.
    ''' </summary>
    Public Sub clicklist() Handles lispat.SelectedIndexChanged
        Dim variable As Short
        For variable = 0 To 27
            Text_Renamed(variable).Text = ""
        Next
        ' SelectedIndex is -1 when nothing is selected, for example after chglispat clears the
        ' list, and then the boxes are left blank with no query.
        If lispat.SelectedIndex > -1 Then
            gmanuelle.modpatient = -1
            gmanuelle.suppatient = 0
            gmanuelle.noupatient = 0
            Dim sql As String
            sql = "select * from patient where identifiant=" & VB6.GetItemData(lispat, lispat.SelectedIndex) & ""

            patient_base.db_dyna_patient(sql)
            With Vitale_declaration.dyna_patient
                If .EOF And .BOF Then
                    MsgBox("Probleme")
                Else
                    ' Box 0 shows numdossier when it is non-empty, and otherwise the row's
                    ' identifiant.
                    If fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("numdossier")) <> "" Then
                        Text_Renamed(0).Text = CStr(Vitale_declaration.dyna_patient.Fields("numdossier").Value)
                    Else
                        Text_Renamed(0).Text = CStr(Vitale_declaration.dyna_patient.Fields("identifiant").Value)
                    End If
                    If Not (Vitale_declaration.dyna_patient.Fields("datecre").Value Is System.DBNull.Value) Then Text_Renamed(1).Text = DateValue(Trim(CStr(Vitale_declaration.dyna_patient.Fields("datecre").Value))).ToString("dd/MM/yyyy")

                    ' When a nomjf is present, box 2 gets nomjf and box 3 gets nom. Without one,
                    ' box 2 gets nom and box 3 is blanked.
                    If fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("nomjf")).Length > 0 Then
                        Text_Renamed(3).Text = CStr(Vitale_declaration.dyna_patient.Fields("nom").Value)
                        Text_Renamed(2).Text = CStr(Vitale_declaration.dyna_patient.Fields("nomjf").Value)
                    Else
                        Text_Renamed(2).Text = CStr(Vitale_declaration.dyna_patient.Fields("nom").Value)
                        Text_Renamed(3).Text = ""
                    End If

                    If Not (Vitale_declaration.dyna_patient.Fields("prenom").Value Is System.DBNull.Value) Then Text_Renamed(4).Text = CStr(Vitale_declaration.dyna_patient.Fields("prenom").Value)
                    If Not (Vitale_declaration.dyna_patient.Fields("adresse").Value Is System.DBNull.Value) Then Text_Renamed(5).Text = CStr(Vitale_declaration.dyna_patient.Fields("adresse").Value)
                    If Not (Vitale_declaration.dyna_patient.Fields("cp").Value Is System.DBNull.Value) Then Text_Renamed(6).Text = CStr(Vitale_declaration.dyna_patient.Fields("cp").Value)
                    If Not (Vitale_declaration.dyna_patient.Fields("ville").Value Is System.DBNull.Value) Then Text_Renamed(7).Text = CStr(Vitale_declaration.dyna_patient.Fields("ville").Value)
                    ' A non-null datelunaire takes precedence over dnaiss. An 8-character value is
                    ' read as yyyymmdd and rearranged with no date check, so "19850230" becomes
                    ' "30/02/1985", a text IsDate rejects. Any other length leaves box 8 empty.
                    If Vitale_declaration.dyna_patient.Fields("datelunaire").Value Is System.DBNull.Value Then
                        If Not (IsDBNull(Vitale_declaration.dyna_patient.Fields("dnaiss").Value)) Then Text_Renamed(8).Text = DateValue(Trim(CStr(Vitale_declaration.dyna_patient.Fields("dnaiss").Value))).ToString("dd/MM/yyyy") Else Text_Renamed(8).Text = ""
                    Else
                        If Len(Vitale_declaration.dyna_patient.Fields("datelunaire").Value) = 8 Then
                            Text_Renamed(8).Text = Mid(CStr(Vitale_declaration.dyna_patient.Fields("datelunaire").Value), 7, 2) & "/" & Mid(CStr(Vitale_declaration.dyna_patient.Fields("datelunaire").Value), 5, 2) & "/" & Strings.Left(CStr(Vitale_declaration.dyna_patient.Fields("datelunaire").Value), 4)
                        Else
                            Text_Renamed(8).Text = ""
                        End If
                    End If

                    ' Birth date, NIR, key and caisse are also kept as first displayed, after
                    ' formatting. Nouveau_Click sets the same four variables from its dialog.
                    dateNaissanceOriginalPatient = Text_Renamed(8).Text

                    If Not (Vitale_declaration.dyna_patient.Fields("datefindroits").Value Is System.DBNull.Value) Then Text_Renamed(21).Text = fonctionsCommunes.videsinulldate(Vitale_declaration.dyna_patient.Fields("datefindroits")).ToString("dd/MM/yyyy") Else Text_Renamed(21).Text = ""
                    If Not (Vitale_declaration.dyna_patient.Fields("datefincentpcent").Value Is System.DBNull.Value) Then Text_Renamed(22).Text = fonctionsCommunes.videsinulldate(Vitale_declaration.dyna_patient.Fields("datefincentpcent")).ToString("dd/MM/yyyy") Else Text_Renamed(22).Text = ""
                    If Not (Vitale_declaration.dyna_patient.Fields("datefinmutuelle").Value Is System.DBNull.Value) Then Text_Renamed(28).Text = fonctionsCommunes.videsinulldate(Vitale_declaration.dyna_patient.Fields("datefinmutuelle")).ToString("dd/MM/yyyy") Else Text_Renamed(28).Text = ""
                    If Not (Vitale_declaration.dyna_patient.Fields("nomassu").Value Is System.DBNull.Value) Then Text_Renamed(9).Text = CStr(Vitale_declaration.dyna_patient.Fields("nomassu").Value)
                    If Not (Vitale_declaration.dyna_patient.Fields("prenomassu").Value Is System.DBNull.Value) Then Text_Renamed(10).Text = CStr(Vitale_declaration.dyna_patient.Fields("prenomassu").Value)
                    Text_Renamed(11).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("adresseassu"))

                    Text_Renamed(12).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("cpassu"))

                    Text_Renamed(13).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("villeassu"))
                    _Text_15.Text = TransCAM_Library.gmanuelle.EnleveBlancs(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("secuassu")))
                    nirOriginalPatient = _Text_15.Text
                    _Text_16.Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("clesecuassu"))
                    cleNirOriginalPatient = _Text_16.Text
                    ' Numeric codes are left-padded: regime to 2 digits ("1" becomes "01"), caisse
                    ' to 3 ("12" becomes "012") and centre to 4 ("75" becomes "0075").
                    ' maj_donnees_patient stores caisse and centre through Val, which drops the
                    ' zeros, so this padding restores them on each load. Non-numeric text is shown
                    ' unchanged.
                    If IsNumeric(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("regime"))) Then Text_Renamed(17).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("regime")).PadLeft(2, "0"c) Else Text_Renamed(17).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("regime"))
                    If IsNumeric(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("caissegest"))) Then Text_Renamed(18).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("caissegest")).PadLeft(3, "0"c) Else Text_Renamed(18).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("caissegest"))
                    caisseOriginalPatient = Text_Renamed(18).Text
                    If IsNumeric(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("centregest"))) Then Text_Renamed(19).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("centregest")).PadLeft(4, "0"c) Else Text_Renamed(19).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("centregest"))
                    Text_Renamed(20).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("codegestion"))
                    Text_Renamed(23).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("identmutuelle"))
                    Text_Renamed(24).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("garantiesmutuelle"))
                    Text_Renamed(25).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("noadhermut"))
                    Text_Renamed(26).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("typeimmat"))
                    Text10.Text = fonctionsCommunes.zerosinull(Vitale_declaration.dyna_patient.Fields("ranggem"))

                    ' Check2 is ticked only when conventionreferent equals field 2 of bloc1cps and
                    ' Declarat.medecinreferent is true. When the box is ticked,
                    ' maj_donnees_patient writes that same value back.
                    If fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("conventionreferent")) = structures_publiques_cps.bloc1cps.Fields(2) And Declarat.medecinreferent Then
                        Check2.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If

                    ' Only "1" ticks Check1, which is what maj_donnees_patient writes for a
                    ' checked box.
                    If fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("droitsmutuelle")) = "1" Then
                        Check1.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If

                    Text5.Text = Trim(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("traitementAMC")))
                    Text6.Text = Trim(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("hotegestionnaireAMC")))
                    Text4.Text = Trim(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("domaineAMC")))
                    Text3.Text = Trim(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("routagefluxAMC")))
                    aiguillageSTS.Text = Trim(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("aiguillageSTS")))
                    Text_Renamed(30).Text = Trim(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("noamc")))
                    Text_Renamed(31).Text = Trim(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("noassureAMC")))
                    If Not (Vitale_declaration.dyna_patient.Fields("datedebutcomp").Value Is System.DBNull.Value) Then Text_Renamed(29).Text = fonctionsCommunes.videsinulldate(Vitale_declaration.dyna_patient.Fields("datedebutcomp")).ToString("dd/MM/yyyy") Else Text_Renamed(29).Text = ""
                    Text_Renamed(27).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("qualite"))

                    ' libellecartevitale is used directly as a list position. A negative value, or
                    ' one at or past the item count, falls back to 0, so a 5 with three items
                    ' selects the first entry. The step is skipped on an empty combo, where
                    ' setting SelectedIndex to 0 would throw.
                    If Combo1.Items.Count > 0 Then
                        Dim numcom As Integer
                        numcom = fonctionsCommunes.zerosinull(Vitale_declaration.dyna_patient.Fields("libellecartevitale"))
                        If numcom < 0 Or numcom >= Combo1.Items.Count Then numcom = 0
                        Combo1.SelectedIndex = numcom
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' When typrpat is non-zero nothing is saved, but the jump still disables the modify button. A
    ''' failed controle_patient returns before that point, leaving the button enabled so the user
    ''' can correct the data and retry. With no selection, val_patient receives -1.
    ''' </summary>
    Private Sub modifier_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles modifier.Click
        If gmanuelle.typrpat <> 0 Then GoTo EventExitSub

        If controle_patient() < 0 Then Exit Sub


        Dim num_ident As Integer
        num_ident = -1
        If lispat.SelectedIndex > -1 Then
            num_ident = VB6.GetItemData(lispat, lispat.SelectedIndex)
        End If
        patient_base.val_patient(num_ident)

        ' After a save all three mode flags return to 0, and delete and new are enabled again;
        ' Nouveau_Click disables them.
        gmanuelle.modpatient = 0
        gmanuelle.suppatient = 0
        gmanuelle.noupatient = 0

        supprimer.Enabled = True
        nouveau.Enabled = True
EventExitSub:
        modifier.Enabled = False

    End Sub

    ''' <summary>
    ''' Copies the ADR result into both the insured and the patient boxes. The same family name and
    ''' first name go to boxes 9 and 10 and to boxes 2 and 4, and the same address goes to boxes 5–7
    ''' and 11–13. It then overwrites the regime, caisse and centre that Nouveau_Click copied from
    ''' its dialog. It is called only when ADR succeeded.
    ''' </summary>
    Private Sub mettreAJourInformationsPatientsAvecAdr()

        _Text_9.Text = ADR_infos.nomFamille
        _Text_10.Text = ADR_infos.prenom


        _Text_2.Text = ADR_infos.nomFamille
        _Text_3.Text = ADR_infos.nomUsuel
        _Text_4.Text = ADR_infos.prenom
        _Text_5.Text = ADR_infos.rue
        _Text_6.Text = ADR_infos.codePostal
        _Text_7.Text = ADR_infos.ville

        _Text_11.Text = ADR_infos.rue
        _Text_12.Text = ADR_infos.codePostal
        _Text_13.Text = ADR_infos.ville

        _Text_17.Text = ADR_infos.regime
        _Text_18.Text = ADR_infos.caisse
        _Text_19.Text = ADR_infos.centre

        ' A non-empty complementary organism number ticks Check1, shows the mutual fields and
        ' fills them from ADR_infosComplementaires. One specific organism number is swapped for
        ' another before it goes into box 23, and box 24 is always cleared.
        If ADR_infosComplementaires.Num_OrganismeComplementaire.Length > 0 Then
            Check1.Checked = True
            setMutuelleVisible(True)
            _Text_29.Text = ADR_infosComplementaires.Debut
            _Text_28.Text = ADR_infosComplementaires.Fin
            If ADR_infosComplementaires.Num_OrganismeComplementaire = "75500025" Then
                _Text_23.Text = "75500017"
            Else
                _Text_23.Text = ADR_infosComplementaires.Num_OrganismeComplementaire
            End If


            _Text_24.Text = ""
            _Text_30.Text = ADR_infosComplementaires.ServiceSTS
            Text5.Text = ADR_infosComplementaires.IndicateurDeTraitement
            aiguillageSTS.Text = ADR_infosComplementaires.AiguillageSTS
        Else
            Check1.Checked = False
            setMutuelleVisible(False)
            _Text_29.Text = ""
            _Text_28.Text = ""

            ' Situation codes "12", "13" and "14" show the matching ACS A, B or C label. Any other
            ' code leaves ServiceADRLbl as it already was, because it is not hidden here.
            If ADR_infos.codeSituationParticuliere = "12" Then
                ServiceADRLbl.Text = "Contrat ACS A"
                ServiceADRLbl.Visible = True


            ElseIf ADR_infos.codeSituationParticuliere = "13" Then
                ServiceADRLbl.Text = "Contrat ACS B"
                ServiceADRLbl.Visible = True

            ElseIf ADR_infos.codeSituationParticuliere = "14" Then
                ServiceADRLbl.Text = "Contrat ACS C"
                ServiceADRLbl.Visible = True
            End If


            _Text_23.Text = ""
            _Text_24.Text = ""
            _Text_30.Text = ""
            Text5.Text = ""
            aiguillageSTS.Text = ""
        End If
        ' The combo of card labels is reloaded only when ADR returned a regime, so an empty regime
        ' keeps the current entries.
        If Len(ADR_infos.regime) > 0 Then
            chargercombolibellesvitale(Me, ADR_infos.regime)
        End If


        ' Type immatriculation is forced to "A", which controle_patient accepts. The qualité from
        ' ADR still has to be 0 to 9, and not 7, to pass validation.
        _Text_26.Text = "A"

        _Text_27.Text = ADR_infos.qualite

    End Sub
    ''' <summary>
    ''' Order matters. The boxes are cleared and noupatient is set to -1, then the buttons are
    ''' switched, the dialog runs modally and its results are applied. Dispose comes last because
    ''' the dialog's text boxes are read up to that point. frmSync is pointed at the Formsoin
    ''' instance before anything else.
    ''' </summary>
    Private Sub Nouveau_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles nouveau.Click
        IMTservice.frmSync = Formsoin.FormSoin_Instance

        Dim variable As Object

        ' Boxes 0 to 31 are cleared, so nothing of the previous patient is kept unless it is set
        ' below.
        For variable = 0 To 31
            Text_Renamed(variable).Text = ""
        Next

        gmanuelle.modpatient = 0
        gmanuelle.suppatient = 0
        gmanuelle.noupatient = -1

        modifier.Enabled = False
        supprimer.Enabled = False
        nouveau.Enabled = False
        cok.Enabled = True


        Label_ADR.Visible = False
        differencesAdrFrm.Hide()

        Dim FrmNouveauPatientAdr As New FrmNouveauPatientAdr
        FrmNouveauPatientAdr.ParentRect = Me.Bounds
        ' ShowDialog blocks until the dialog closes. useAdr, statutAdr and erreurAdr are read only
        ' afterwards, as the dialog left them.
        FrmNouveauPatientAdr.ShowDialog()
        ' Every difference category is enabled whenever ADR was chosen and the status is not
        ' EnErreur.
        If Not (statutAdr = StatutAdrType.EnErreur) And FrmNouveauPatientAdr.useAdr Then

            differencesAdrFrm.useToutesDifferences = True
            differencesAdrFrm.useDifferencesGenerales = True
            differencesAdrFrm.useDifferencesAssuranceMaladie = True
            differencesAdrFrm.useDifferencesMutuelle = True
            useDifferencesAt = True

            differencesAdrFrm.useDifferencesCouverture = True
        End If

        ' The regime and caisse typed in the dialog, together with forcerComparaisonOk set to
        ' True, are handed to gererLeRetourAdr.
        Dim parametresDifferencesADR As New parametresDifferencesADRStructure


        parametresDifferencesADR.regime = FrmNouveauPatientAdr.RegimeTextBox.Text
        parametresDifferencesADR.caisse = FrmNouveauPatientAdr.CodeCaisseTextBox.Text

        parametresDifferencesADR.forcerComparaisonOk = True

        gererLeRetourAdr(parametresDifferencesADR)

        ' These identity values fill the boxes whatever ADR returned. The original-value variables
        ' take the same values, as clicklist does for a loaded row.
        _Text_15.Text = FrmNouveauPatientAdr.NumAssureTextBox.Text
        nirOriginalPatient = FrmNouveauPatientAdr.NumAssureTextBox.Text

        _Text_8.Text = FrmNouveauPatientAdr.DateNaissanceTextBox.Text
        dateNaissanceOriginalPatient = FrmNouveauPatientAdr.DateNaissanceTextBox.Text

        Text10.Text = FrmNouveauPatientAdr.rangGemTextBox.Text

        _Text_16.Text = FrmNouveauPatientAdr.cleTextBox.Text
        cleNirOriginalPatient = FrmNouveauPatientAdr.cleTextBox.Text

        _Text_17.Text = FrmNouveauPatientAdr.RegimeTextBox.Text
        _Text_18.Text = FrmNouveauPatientAdr.CodeCaisseTextBox.Text
        _Text_19.Text = FrmNouveauPatientAdr.CodeCentreTextBox.Text

        caisseOriginalPatient = FrmNouveauPatientAdr.CodeCaisseTextBox.Text
        ' On ADR success every difference category is switched on, and
        ' mettreAJourInformationsPatientsAvecAdr overwrites the names, addresses and regime,
        ' caisse and centre typed in the dialog. caisseOriginalPatient keeps the dialog's caisse.
        If FrmNouveauPatientAdr.useAdr And statutAdr = StatutAdrType.Succès Then
            differencesAdrFrm.useDifferencesAssuranceMaladie = True
            useDifferencesAt = True
            differencesAdrFrm.useDifferencesCouverture = True
            differencesAdrFrm.useDifferencesGenerales = True
            differencesAdrFrm.useDifferencesMutuelle = True
            mettreAJourInformationsPatientsAvecAdr()
        Else
            ' An ADR error shows the red label, with its text chosen by erreurAdr and
            ' texteErreurADR as tooltip. The error image is loaded only if its file exists.
            ' Without ADR nothing is shown. Type "A" is set here as well, so every new patient
            ' starts with type "A".
            If FrmNouveauPatientAdr.useAdr And statutAdr = StatutAdrType.EnErreur Then

                If erreurAdr = adrErreurType.ValeurInconnueRetournée Then
                    Label_ADR.Text = "Valeur Inconnue retournée par ADR"
                Else
                    Label_ADR.Text = "Erreur ADR"
                End If
                adrErreurToolTip.SetToolTip(Label_ADR, texteErreurADR)
                Label_ADR.ForeColor = Color.Red
                Label_ADR.Visible = True
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Images\adri - ombrelle_small_Erreur_adr2.png") Then
                    Button_ADR.Image = System.Drawing.Image.FromFile(My.Application.Info.DirectoryPath & "\Images\adri - ombrelle_small_Erreur_adr2.png")
                End If

            End If
            _Text_26.Text = "A"
        End If

        FrmNouveauPatientAdr.Dispose()

    End Sub

    Private Sub supprimer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles supprimer.Click

        ' supprimerPatient is consulted first with the identifiant and the list text. The
        ' confirmation is asked only when it returns True, and 6 is the Yes answer of a YesNo box.
        If patient_base.supprimerPatient(VB6.GetItemData(lispat, lispat.SelectedIndex), lispat.GetItemText(lispat.SelectedItem)) Then
            Dim reponse As Short
            reponse = MsgBox("Confirmez-vous la suppression du patient " & lispat.GetItemText(lispat.SelectedItem), MsgBoxStyle.YesNo)
            If reponse = 6 Then
                Dim sql As String
                sql = "delete from patient where identifiant=" & VB6.GetItemData(lispat, lispat.SelectedIndex) & ";"

                patient_base.base_patient.Execute(sql)
                ' Rerunning the search drops the deleted row from the list and clears the
                ' selection.
                chglispat()

            End If
        End If

    End Sub


    Private Sub Text_Renamed_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text_Renamed.TextChanged
        Dim Index As Short = Text_Renamed.GetIndex(eventSender)
        If Index = 27 Then
        End If


        ' Each date box's text goes through trtdatechange and is written back. Assigning a
        ' different Text raises TextChanged again, so the handler runs on its own result until the
        ' text stops changing. The text turns red (&HFF as an OLE colour) when it is not a date,
        ' and back to the system window-text colour (&H80000008) when it is. A birth date that
        ' only controle_date_lunaire accepts therefore stays red.
        If Index = 8 Or Index = 21 Or Index = 22 Or Index = 28 Or Index = 29 Then
            Text_Renamed(Index).Text = TransCAM_Library.interface_entree_generale_librairie.trtdatechange(Text_Renamed(Index))
            If Not IsDate(Text_Renamed(Index).Text) Then
                Text_Renamed(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
            Else
                Text_Renamed(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)

            End If
        End If
    End Sub
    Private Sub Text_Renamed_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text_Renamed.DoubleClick
        Dim libel As String
        Dim Index As Short = Text_Renamed.GetIndex(eventSender)
        ' Double-clicking the regime, caisse, centre or code box shows the label for the regime,
        ' caisse and centre of dyna_patient's current record, not of the boxes, so unsaved edits
        ' are not reflected. An empty recordset shows nothing.
        If lispat.SelectedIndex > -1 Then

            If Index = 17 Or Index = 18 Or Index = 19 Or Index = 20 Then

                With Vitale_declaration.dyna_patient
                    If .EOF And .BOF Then
                        Exit Sub
                    End If

                    libel = Interface_entree_librairie.get_libelle_regime(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("regime")), fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("caissegest")), .Fields("centregest").Value, True)
                    MsgBox(libel)
                End With
            End If

        End If
    End Sub
    Private Sub Text_Renamed_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text_Renamed.KeyDown
        Dim keyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = Text_Renamed.GetIndex(eventSender)
        ' In the five date boxes, moinsnumerique is set True for the numeric-keypad minus and
        ' False for any other key. Other boxes leave it as it was. KeyDown fires before the
        ' TextChanged caused by the same key.
        If Index = 8 Or Index = 21 Or Index = 22 Or Index = 28 Or Index = 29 Then
            If keyCode = System.Windows.Forms.Keys.Subtract Then
                moinsnumerique = True
            Else
                moinsnumerique = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the search in Vitale_declaration.sqlstr, opens it into the shared dyna_patient
    ''' (replacing the row clicklist loaded) and refills lispat. The search text goes through
    ''' epuresql, and trtaccentforlike for LIKE patterns, and the trailing * is the DAO/Jet LIKE
    ''' wildcard, so the matches are prefix matches.
    ''' </summary>
    Public Sub chglispat()
        Cursor.Current = Cursors.WaitCursor
        Me.lispat.Items.Clear()
        If Me.critrech.Text = "" Then
            Vitale_declaration.sqlstr = "select * from patient order by nom, prenom"
        Else
            ' With no space, rows match on a name prefix, an exact secu or an insured-name prefix.
            ' With spaces the text is split at the last one, so "ABC DE F" gives a name part "ABC
            ' DE" and a first-name part "F". The name and first-name pairs on patient and insured
            ' are then added to the whole-text matches.
            If InStrRev(Me.critrech.Text, " ") = 0 Then
                Vitale_declaration.sqlstr = "select * from patient where nom like '" & trtaccentforlike(epuresql((Me.critrech.Text))) & "*' or secu='" & epuresql((Me.critrech.Text)) & "' or nomassu like '" & trtaccentforlike(epuresql(Me.critrech.Text)) & "*' order by nom, prenom"
            Else
                Dim partnom As String = trtaccentforlike(Microsoft.VisualBasic.Left(epuresql(Me.critrech.Text), InStrRev(Me.critrech.Text, " ") - 1))
                Dim partprenom As String = trtaccentforlike(Microsoft.VisualBasic.Right(epuresql(Me.critrech.Text), Len(epuresql(Me.critrech.Text)) - InStrRev(Me.critrech.Text, " ")))
                Vitale_declaration.sqlstr = "select * from patient where nom like '" & trtaccentforlike(epuresql((Me.critrech.Text))) & "*' or secu='" & epuresql((Me.critrech.Text)) & "' or nomassu like '" & trtaccentforlike(epuresql(Me.critrech.Text)) & "*' or (nom like '" & partnom & "*' and prenom like '" & partprenom & "*') or (nomassu like '" & partnom & "*' and prenomassu like '" & partprenom & "*') order by nom, prenom"
            End If
        End If
        db_dyna_patient(Vitale_declaration.sqlstr)
        If Not (Vitale_declaration.dyna_patient.EOF And Vitale_declaration.dyna_patient.BOF) Then
            Vitale_declaration.dyna_patient.MoveFirst()
            Do While Not Vitale_declaration.dyna_patient.EOF
                Dim lnom As Integer
                Dim dtns As String
                Dim check As String
                ' Padding depends on name length: 35 spaces for an empty name, 20 for 1 to 8
                ' characters, 5 for 9 to 15 and none above that, so a 6-character name gets 20. A
                ' tab then precedes the first name.
                lnom = Len(Vitale_declaration.dyna_patient.Fields("nom").Value)
                If lnom = 0 Then
                    check = Space(35)
                ElseIf lnom <= 8 Then
                    check = Space(20)
                ElseIf lnom <= 15 Then
                    check = Space(5)
                Else
                    check = ""
                End If
                dtns = DateDeNaissanceAffichee()
                ' The cap is checked before each add, so loading stops with a message once 32761
                ' items are listed.
                If Me.lispat.Items.Count > 32760 Then
                    Cursor.Current = Cursors.Default
                    MsgBox("La liste a dépassé le maximum " & Chr(13) & Chr(10) & "Elle n'est que partiellement chargée")
                    Exit Do
                End If
                Me.lispat.Items.Add(dtns & Space(4) & Vitale_declaration.dyna_patient.Fields("nom").Value & check & Chr(9) & Vitale_declaration.dyna_patient.Fields("prenom").Value)
                ' ItemData holds the identifiant that clicklist, modifier_Click, supprimer_Click
                ' and ok_choix_patient read back.
                VB6.SetItemData(Me.lispat, Me.lispat.Items.Count - 1, Str(Vitale_declaration.dyna_patient.Fields("identifiant").Value))
                Vitale_declaration.dyna_patient.MoveNext()
            Loop
            Cursor.Current = Cursors.Default
        Else
            ' Runs only when the first query returned nothing. A leading digit searches on a secu
            ' prefix, and any other text on a name or insured-name prefix of the whole text, with
            ' no name split, ordered by name only.
            If IsNumeric(Microsoft.VisualBasic.Left(Me.critrech.Text, 1)) Then
                Vitale_declaration.sqlstr = "select * from patient where secu like'" & epuresql(Me.critrech.Text) & "*' order by nom"
            Else
                Vitale_declaration.sqlstr = "select * from patient where nom like'" & trtaccentforlike(epuresql(Me.critrech.Text)) & "*' or nomassu like '" & trtaccentforlike(epuresql(Me.critrech.Text)) & "*' order by nom"
            End If
            db_dyna_patient(Vitale_declaration.sqlstr)
            If Not (Vitale_declaration.dyna_patient.EOF And Vitale_declaration.dyna_patient.BOF) Then
                Vitale_declaration.dyna_patient.MoveFirst()
                Do While Not Vitale_declaration.dyna_patient.EOF
                    Dim lnom As Integer
                    Dim cnom As String
                    lnom = Len(Vitale_declaration.dyna_patient.Fields("nom").Value)
                    If lnom = 0 Then
                        cnom = Space(35)
                    ElseIf lnom <= 8 Then
                        cnom = Space(20)
                    ElseIf lnom <= 15 Then
                        cnom = Space(5)
                    Else
                        cnom = ""
                    End If
                    Me.lispat.Items.Add(DateDeNaissanceAffichee() & Space(4) & Vitale_declaration.dyna_patient.Fields("nom").Value & cnom & Chr(9) & Vitale_declaration.dyna_patient.Fields("prenom").Value)
                    VB6.SetItemData(Me.lispat, Me.lispat.Items.Count - 1, Str(Vitale_declaration.dyna_patient.Fields("identifiant").Value))
                    Vitale_declaration.dyna_patient.MoveNext()
                Loop
                Cursor.Current = Cursors.Default
            Else
                Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' The birth date of the patient at dyna_patient's current record, as the list shows it. With no
    ''' valid dnaiss, an 8-character datelunaire is read as yyyymmdd and shown as dd/mm/yyyy, so
    ''' "20010315" becomes "15/03/2001"; else the date is "??/??/????".
    ''' </summary>
    Private Function DateDeNaissanceAffichee() As String
        If Len(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("dnaiss"))) = 0 Or Not IsDate(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("dnaiss"))) Then
            If Len(fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("datelunaire"))) = 8 Then
                Return Mid(Vitale_declaration.dyna_patient.Fields("datelunaire").Value, 7, 2) & "/" & Mid(Vitale_declaration.dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" & Microsoft.VisualBasic.Left(Vitale_declaration.dyna_patient.Fields("datelunaire").Value, 4)
            End If
            Return "??/??/????"
        End If
        ' In VB6.Format, "mm" after "dd" stands for the month, so this yields day/month/year.
        Return VB6.Format(Vitale_declaration.dyna_patient.Fields("dnaiss").Value, "dd/mm/yyyy")
    End Function

	''' <summary>
	''' Returns 0 when every check passes, or -1 at the first failure after its message, so check
	''' order decides which error is reported. Under Option Compare Text, string comparisons here
	''' ignore case, so "a" passes the type check. For regime 3, a 3-character centre gets a "0"
	''' appended ("123" becomes "1230") before any check, even if a later one fails.
	''' </summary>
	Public Function controle_patient() As Short
		Dim cle As Short
		Dim matricule As String
		If Val(Me.Text_Renamed(17).Text) = 3 Then
			If Len(Me.Text_Renamed(19).Text) = 3 Then
				Me.Text_Renamed(19).Text = Me.Text_Renamed(19).Text & "0"
			End If
		End If
		' Compared as text, so only "01" with caisse "000" is refused; "1" with "000" passes this
		' check.
		If Me.Text_Renamed(17).Text = "01" Then
			If Me.Text_Renamed(18).Text = "000" Then
				MsgBox("Caisse invalide pour le régime général")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If Me._Text_9.Text = "" Then
			MsgBox("Nom de l'assuré obligatoire")
			controle_patient = -1
			Exit Function
		End If
		
		If Me._Text_10.Text = "" Then
			MsgBox("Prénom de l'assuré obligatoire")
			controle_patient = -1
			Exit Function
		End If
		
		If Me.Text_Renamed(2).Text = "" Then
			MsgBox("Nom du patient obligatoire")
			controle_patient = -1
			Exit Function
		End If
		
		' The birth date must be an ordinary date or pass controle_date_lunaire, which lets
		' through texts such as "30/02/1985" as clicklist builds them.
		If Not IsDate(Me.Text_Renamed(8).Text) Then
			If Not controle_date_lunaire(Me.Text_Renamed(8).Text) Then
				MsgBox("Date de naissance invalide entrez une date sous la forme JJ/MM/AAAA")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If Not IsNumeric(Me.Text10.Text) Then
			MsgBox("Rang gemmellaire non numérique")
			controle_patient = -1
			Exit Function
		End If
		
		
		' Spaces are removed before counting, so "1 23 45 67 890 123" is 13 characters and passes.
		matricule = Me._Text_15.Text
		matricule = matricule.Replace(" ", "")
		If Len(matricule) <> 13 Then
			MsgBox("Numéro SS invalide")
			controle_patient = -1
			Exit Function
		End If
		
		' The three end dates are optional, but a non-empty one must be a date.
		' maj_donnees_patient relies on this when it calls CDate on boxes 21 and 22.
		If Me.Text_Renamed(28).Text <> "" Then
			If Not IsDate(Me.Text_Renamed(28).Text) Then
				MsgBox("Date de fin droits mutuelle invalide")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If Me.Text_Renamed(21).Text <> "" Then
			If Not IsDate(Me.Text_Renamed(21).Text) Then
				MsgBox("Date de fin droits invalide")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		If Me.Text_Renamed(22).Text <> "" Then
			If Not IsDate(Me.Text_Renamed(22).Text) Then
				MsgBox("Date de fin droits 100% invalide")
				controle_patient = -1
				Exit Function
			End If
		End If
		
		' The key must be exactly two numeric characters. controlecleassure then checks it against
		' the spaceless 13-character number, and a negative result rejects it.
		If Len(Me._Text_16.Text) <> 2 Then
			MsgBox("Clé Numéro SS invalide")
			controle_patient = -1
			Exit Function
		End If
		If Not IsNumeric(Me._Text_16.Text) Then
			MsgBox("Clé Numéro SS non numérique")
			controle_patient = -1
			Exit Function
		End If
		
		cle = Val(Me._Text_16.Text)
		
		If gmanuelle.controlecleassure(matricule, cle) < 0 Then
			MsgBox("Clé Numéro SS non valide")
			controle_patient = -1
			Exit Function
		End If
		
		
		If Me.Text_Renamed(26).Text = "" Or (Me.Text_Renamed(26).Text <> "A" And Me.Text_Renamed(26).Text <> "B") Then
			MsgBox("Type immatriculation invalide")
			controle_patient = -1
			Exit Function
		End If
		If Me.Text_Renamed(27).Text = "" Or Not IsNumeric(Me.Text_Renamed(27).Text) Then
			MsgBox("Qualité du beneficiaire invalide")
			controle_patient = -1
			Exit Function
		End If
		' Qualité must be numeric from 0 to 9, excluding 7: "7" and "12" are rejected and "0" is
		' accepted.
		If Val(Me.Text_Renamed(27).Text) < 0 Or Val(Me.Text_Renamed(27).Text) > 9 Or Val(Me.Text_Renamed(27).Text) = 7 Then
			MsgBox("Qualité du beneficiaire invalide")
			controle_patient = -1
			Exit Function
		End If
		controle_patient = 0
	End Function
	
	

    ''' <summary>
    ''' Assigns the boxes to the fields of dyna_patient's current record, so it must be positioned
    ''' on the patient being saved.
    ''' </summary>
    Sub maj_donnees_patient()
        Dim chaine As String
        Dim modifs As Boolean
        '------------------------------------------------------------------------------
        ' vérifier si le patient était enregistré à partir d'un flux réception
        '------------------------------------------------------------------------------
        If Vitale_declaration.dyna_patient.Fields("tla_recup").Value Then
            ' For a row marked tla_recup, a change to name, first name, birth date, NIR, key,
            ' qualité, regime, caisse, centre or rank clears the mark. charger_donnees_patient_tla
            ' then refuses that patient's TLA data unless a card is present. Changes to address or
            ' mutual fields keep the mark.
            If Vitale_declaration.dyna_patient.Fields("nom").Value <> Me.Text_Renamed(2).Text Then
                modifs = True
            End If
            If Vitale_declaration.dyna_patient.Fields("prenom").Value <> Me.Text_Renamed(4).Text Then
                modifs = True
            End If
            If IsDate(Me.Text_Renamed(8).Text) Then
                If Vitale_declaration.dyna_patient.Fields("dnaiss").Value <> CDate(Me.Text_Renamed(8).Text) Then
                    modifs = True
                End If
            End If
            If Not IsDate(Me.Text_Renamed(8).Text) Or Microsoft.VisualBasic.Len(Me.Text_Renamed(8).Text) = 10 Then
                If Vitale_declaration.dyna_patient.Fields("datelunaire").Value <> gmanuelle.mef_date_lunaire(Me.Text_Renamed(8).Text) Then
                    modifs = True
                End If
            End If

            If Vitale_declaration.dyna_patient.Fields("secuassu").Value <> Me._Text_15.Text.Replace(" ", "") Then
                modifs = True
            End If
            If Vitale_declaration.dyna_patient.Fields("clesecuassu").Value <> Me._Text_16.Text Then
                modifs = True
            End If
            If Vitale_declaration.dyna_patient.Fields("qualite").Value <> Val(Me.Text_Renamed(27).Text) Then
                modifs = True
            End If
            If Vitale_declaration.dyna_patient.Fields("regime").Value <> Me.Text_Renamed(17).Text Then
                modifs = True
            End If
            If Vitale_declaration.dyna_patient.Fields("caissegest").Value <> Me.Text_Renamed(18).Text Then
                modifs = True
            End If
            If Vitale_declaration.dyna_patient.Fields("centregest").Value <> Me.Text_Renamed(19).Text Then
                modifs = True
            End If
            If Vitale_declaration.dyna_patient.Fields("ranggem").Value <> Me.Text10.Text Then
                modifs = True
            End If
            If modifs = True Then
                Vitale_declaration.dyna_patient.Fields("tla_recup").Value = 0
            End If
        End If

        Vitale_declaration.dyna_patient.Fields("nom").Value = Me.Text_Renamed(2).Text
        Vitale_declaration.dyna_patient.Fields("nomjf").Value = Me.Text_Renamed(3).Text
        Vitale_declaration.dyna_patient.Fields("prenom").Value = Me.Text_Renamed(4).Text
        Vitale_declaration.dyna_patient.Fields("adresse").Value = Me.Text_Renamed(5).Text
        Vitale_declaration.dyna_patient.Fields("cp").Value = Me.Text_Renamed(6).Text
        Vitale_declaration.dyna_patient.Fields("ville").Value = Me.Text_Renamed(7).Text

        ' A text that is not a date, or is exactly 10 characters, goes to mef_date_lunaire
        ' unchanged. A valid date of another length is first reformatted, so "1/2/1990" becomes
        ' "01/02/1990".
        If Not IsDate(Me.Text_Renamed(8).Text) Or Microsoft.VisualBasic.Len(Me.Text_Renamed(8).Text) = 10 Then
            Vitale_declaration.dyna_patient.Fields("datelunaire").Value = gmanuelle.mef_date_lunaire(Me.Text_Renamed(8).Text)
        Else
            Vitale_declaration.dyna_patient.Fields("datelunaire").Value = gmanuelle.mef_date_lunaire(VB6.Format(CDate(Me.Text_Renamed(8).Text), "dd/mm/yyyy"))
        End If

        ' dnaiss is written only for a valid date, so an impossible date keeps the previous
        ' dnaiss.
        If IsDate(Me.Text_Renamed(8).Text) Then
            Vitale_declaration.dyna_patient.Fields("dnaiss").Value = CDate(Me.Text_Renamed(8).Text)
        End If

        Vitale_declaration.dyna_patient.Fields("nomassu").Value = Me.Text_Renamed(9).Text
        Vitale_declaration.dyna_patient.Fields("prenomassu").Value = Me.Text_Renamed(10).Text
        Vitale_declaration.dyna_patient.Fields("adresseassu").Value = Me.Text_Renamed(11).Text
        Vitale_declaration.dyna_patient.Fields("cpassu").Value = Me.Text_Renamed(12).Text
        Vitale_declaration.dyna_patient.Fields("villeassu").Value = Me.Text_Renamed(13).Text

        chaine = Me._Text_15.Text
        chaine = chaine.Replace(" ", "")
        Vitale_declaration.dyna_patient.Fields("secuassu").Value = chaine
        Vitale_declaration.dyna_patient.Fields("clesecuassu").Value = Me._Text_16.Text
        Vitale_declaration.dyna_patient.Fields("regime").Value = Me.Text_Renamed(17).Text
        ' Val drops leading zeros ("012" is stored as 12), and clicklist pads them back on the
        ' next load.
        Vitale_declaration.dyna_patient.Fields("caissegest").Value = Val(Me.Text_Renamed(18).Text)
        Vitale_declaration.dyna_patient.Fields("centregest").Value = Val(Me.Text_Renamed(19).Text)
        Vitale_declaration.dyna_patient.Fields("codegestion").Value = Me.Text_Renamed(20).Text

        Vitale_declaration.dyna_patient.Fields("identmutuelle").Value = Me.Text_Renamed(23).Text
        Vitale_declaration.dyna_patient.Fields("garantiesmutuelle").Value = Me.Text_Renamed(24).Text
        Vitale_declaration.dyna_patient.Fields("noadhermut").Value = Me.Text_Renamed(25).Text

        ' Str puts a leading space before a non-negative number, so Trim leaves "1" for a checked
        ' box and "0" for an unchecked one, which clicklist reads back.
        Vitale_declaration.dyna_patient.Fields("droitsmutuelle").Value = Trim(Str(Me.Check1.CheckState))

        Vitale_declaration.dyna_patient.Fields("datefinmutuelle").Value = accesbd32.nullsivide(Me.Text_Renamed(28).Text)

        Vitale_declaration.dyna_patient.Fields("routagefluxAMC").Value = Me.Text3.Text
        Vitale_declaration.dyna_patient.Fields("domaineAMC").Value = Me.Text4.Text
        Vitale_declaration.dyna_patient.Fields("traitementAMC").Value = Me.Text5.Text
        Vitale_declaration.dyna_patient.Fields("hotegestionnaireAMC").Value = Me.Text6.Text
        Vitale_declaration.dyna_patient.Fields("aiguillageSTS").Value = Me.aiguillageSTS.Text

        Vitale_declaration.dyna_patient.Fields("noamc").Value = Me.Text_Renamed(30).Text
        Vitale_declaration.dyna_patient.Fields("noassureAMC").Value = Me.Text_Renamed(31).Text

        Vitale_declaration.dyna_patient.Fields("datedebutcomp").Value = accesbd32.nullsivide(Me.Text_Renamed(29).Text)
        Vitale_declaration.dyna_patient.Fields("ranggem").Value = Me.Text10.Text
        Vitale_declaration.dyna_patient.Fields("typeimmat").Value = Me.Text_Renamed(26).Text
        Vitale_declaration.dyna_patient.Fields("qualite").Value = Val(Me.Text_Renamed(27).Text)

        ' An empty box stores DBNull. Otherwise CDate depends on controle_patient having accepted
        ' the text as a date.
        If Me.Text_Renamed(21).Text = "" Then
            Vitale_declaration.dyna_patient.Fields("datefindroits").Value = System.DBNull.Value
        Else
            Vitale_declaration.dyna_patient.Fields("datefindroits").Value = CDate(Me.Text_Renamed(21).Text)
        End If

        If Me.Text_Renamed(22).Text = "" Then
            Vitale_declaration.dyna_patient.Fields("datefincentpcent").Value = System.DBNull.Value
        Else
            Vitale_declaration.dyna_patient.Fields("datefincentpcent").Value = CDate(Me.Text_Renamed(22).Text)
        End If

        ' Stores the ItemData of the selected entry, or 0 when nothing is selected.
        If Me.Combo1.SelectedIndex > -1 Then
            Vitale_declaration.dyna_patient.Fields("libellecartevitale").Value = VB6.GetItemData(Me.Combo1, Me.Combo1.SelectedIndex)
        Else
            Vitale_declaration.dyna_patient.Fields("libellecartevitale").Value = 0
        End If

        ' Ticked, conventionreferent takes field 2 of bloc1cps. Unticked, it is cleared only when
        ' it holds that same value, so a different referent is kept.
        If Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            Vitale_declaration.dyna_patient.Fields("conventionreferent").Value = bloc1cps.Fields(2)
        Else
            If fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("conventionreferent")) = bloc1cps.Fields(2) Then
                Vitale_declaration.dyna_patient.Fields("conventionreferent").Value = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Requeries the selected row, records its identifiant in identpatient, and copies secuassu,
    ''' clesecuassu, nom and prenom to Formsoin. benec is set to 1 before charger_vitale_manuel, and
    ''' a 0 afterwards stops the handover. The TLA data, when Formsoin's mdfse(4) is checked, is
    ''' applied before chdonfds runs.
    ''' </summary>
    Sub ok_choix_patient()
        If Me.lispat.SelectedIndex > -1 Then
            Vitale_declaration.sqlstr = "select * from patient where identifiant=" & VB6.GetItemData(Me.lispat, Me.lispat.SelectedIndex)
            Vitale_declaration.identpatient = VB6.GetItemData(Me.lispat, Me.lispat.SelectedIndex)
            db_dyna_patient(Vitale_declaration.sqlstr)
            If Not (Vitale_declaration.dyna_patient.EOF And Vitale_declaration.dyna_patient.BOF) Then
                Vitale_declaration.dyna_patient.MoveFirst()
                'beneficiaire
                Formsoin.r(0).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("secuassu"))
                Formsoin.r(1).Text = fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("clesecuassu"))
                'patient
                Formsoin.t(3).Text = Vitale_declaration.dyna_patient.Fields("prenom").Value
                Formsoin.r(10).Text = Vitale_declaration.dyna_patient.Fields("nom").Value
                Formsoin.r(11).Text = Vitale_declaration.dyna_patient.Fields("prenom").Value

                '========================================================================================================
                'cette procedure verifie l'existence d'une carte et initialise les données patient et bénéficiaire
                '========================================================================================================

                benec = 1
                TransCAM_Library.patient_base.charger_vitale_manuel(False)
                If benec = 0 Then
                    Exit Sub
                End If
                If Formsoin.mdfse(4).Checked = True Then
                    charger_donnees_patient_tla()
                End If
                Formsoin.FormSoin_Instance.chdonfds()
            End If
        End If
    End Sub

     Public Sub charger_donnees_patient_tla()
        Dim cleurg As Integer


        Dim periodes_tla As DAO.Recordset

        'effectuer l'analyse des données patient pour voir d'ou proviennent les codes
        'et verifier la cohence de la possibilité de recharger les données patient


        If benec = 0 Then Exit Sub
        ' Stops when benec is 0 or the recordset is empty. A row no longer marked tla_recup is
        ' refused unless vitpresente says a card is present.
        If Vitale_declaration.dyna_patient.EOF And Vitale_declaration.dyna_patient.BOF Then Exit Sub

        cleurg = Vitale_declaration.dyna_patient.Fields("identifiant").Value
        If Not Vitale_declaration.dyna_patient.Fields("tla_recup").Value And vitpresente = False Then
            MsgBox("Les données patient ont été modifiées depuis leur déchargement du TLA." & vbCrLf & "Il est impossible de les utiliser pour faire une facture TLA.", MsgBoxStyle.Exclamation, "TransCAM")
            Exit Sub
        End If


        ' tla_typecontexte chooses what is filled on Formsoin. ML with tla_accidentdc "O" and a
        ' valid date ticks Check1(0) and sets dateacc. MT with a valid date ticks mater. AT uses
        ' the accident date, or else the accident number. Any other value fills nothing.
        Select Case fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("tla_typecontexte"))

            Case "ML"
                If fonctionsCommunes.videsinull(Vitale_declaration.dyna_patient.Fields("tla_accidentdc")) = "O" Then
                    If IsDate(Vitale_declaration.dyna_patient.Fields("tla_dateaccdc").Value) Then
                        'date AC/couplée à date AT !!!!, il faut compléter tous les champs avec les mêmes valeurs!
                        Formsoin.Check1(0).CheckState = CheckState.Checked
                        Formsoin.dateacc.Text = VB6.Format(Vitale_declaration.dyna_patient.Fields("tla_dateaccdc").Value, "dd/mm/yyyy")
                    End If
                End If
            Case "MT"
                If IsDate(Vitale_declaration.dyna_patient.Fields("tla_datemater").Value) Then
                    Formsoin.mater.CheckState = CheckState.Checked
                    Formsoin.datmat.Text = VB6.Format(Vitale_declaration.dyna_patient.Fields("tla_datemater").Value, "dd/mm/yyyy")
                End If
            Case "AT"
                If IsDate(Vitale_declaration.dyna_patient.Fields("tla_dateacctrav").Value) Then
                    Formsoin.Check1(1).CheckState = CheckState.Checked
                    Formsoin.dateacc.Text = VB6.Format(Vitale_declaration.dyna_patient.Fields("tla_dateacctrav").Value, "dd/mm/yyyy")
                Else
                    If Not IsDBNull(Vitale_declaration.dyna_patient.Fields("tla_noacctrav").Value) Then
                        Formsoin.Check1(1).CheckState = CheckState.Checked
                        ' The last character of tla_noacctrav is its key and the rest is padded to
                        ' 8 digits, so "1234565" gives noacc "00123456" and cleacc "5".
                        Formsoin.noacc.Text = VB6.Format(Val(Microsoft.VisualBasic.Left(Vitale_declaration.dyna_patient.Fields("tla_noacctrav").Value, Len(Vitale_declaration.dyna_patient.Fields("tla_noacctrav").Value) - 1)), "00000000")
                        Formsoin.cleacc.Text = Microsoft.VisualBasic.Right(Vitale_declaration.dyna_patient.Fields("tla_noacctrav").Value, 1)
                    End If
                End If
        End Select

        ' effectuer la lecture des périodes de couverture à droits continus
        VITALE.cbenef(benec).nbpercc = 0

        ' nbpercc is reset just before this, so a patient with no period rows ends with a count of
        ' 0. Rows are passed to tla_ajout_per_cc one at a time in datedebut order, and the
        ' recordset is closed on both paths.
        Vitale_declaration.sqlstr = "select * from periodecodecouv where idpatient=" & Trim(Str(Vitale_declaration.dyna_patient.Fields("identifiant").Value)) & " order by datedebut"
        periodes_tla = base_patient.OpenRecordset(Vitale_declaration.sqlstr)

        If periodes_tla.EOF And periodes_tla.EOF Then
            periodes_tla.Close()
            Exit Sub
        End If
        While Not periodes_tla.EOF
            tla_ajout_per_cc(periodes_tla.Fields("datedebut"), periodes_tla.Fields("datefin"), periodes_tla.Fields("codeald"), periodes_tla.Fields("codesitu"))
            periodes_tla.MoveNext()
        End While
        periodes_tla.Close()

    End Sub
End Class
