' Collects the recipient address, document type and acknowledgement choice for sending a document
' through MSSanté, as a modal form opened by recupererDestinataireMsSante. The caller presets
' destinataire, the Load handler copies it into the text box, and the buttons fill the box from
' the patient's INS, the patient record or a directory search. The OK handler checks the patient's
' consents and INS status, then fills the public fields the caller reads after the dialog closes.
' Option Compare Text makes string comparisons with = ignore case, but it does not affect Contains
' or StartsWith.
Option Compare Text
Imports DMPLibrary.Tools

Public Class destinataireMsSante
    ''' <summary>
    ''' Holds the validated address after OK and is cleared on Cancel; the shared factory treats a
    ''' short or malformed value as no recipient.
    ''' </summary>
    Public destinataire As String = ""
    Public typeDocRole As DMPLibrary.VIHF.Role = Nothing
    Public accuseReception As Boolean = False
    ''' <summary>
    ''' Set by the patient button when gereSansINSQualifie accepts the fallback; the OK handler then
    ''' lets an unqualified patient through without the INS warning.
    ''' </summary>
    Public forceSansIns As Boolean = False
    ''' <summary>
    ''' Recipients handed to the caller; a directory pick from Button4 may already be here before OK
    ''' is pressed.
    ''' </summary>
    Public dests As New List(Of DMPLibrary.Tools.CDAReader.annuaireSante)

    ''' <summary>
    ''' DialogResult is set to OK first, and every failed check resets it to None and exits, which
    ''' keeps the modal form open for correction.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles btOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Dim infos = teleservices_librairie.getInfosPatientCourant()
        ' With no current patient the id is 0, so the consent checks below are skipped and any
        ' typed address is accepted.
        Dim ident_pat = If(infos Is Nothing, 0, infos.identPatient)
        Dim pat_ins = teleservices_lib_dmp.getIndividusINS(ident_pat)
        If ident_pat > 0 Then
            If pat_ins Is Nothing And Not forceSansIns Then
                teleservices_librairie.afficherPopUp("Pas d'INS Qualifié pour ce patient, veuillez lancer la vérification de l'INS auparavant", PopupErreurType.Warning, "")
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            ElseIf pat_ins IsNot Nothing Then
                If pat_ins.ins_histo.Count > 0 Then

                    ' Only the first INS history entry is compared; a patient mailbox is its
                    ' identifier plus key plus the patient domain, and this refusal applies when
                    ' the patient has not consented to patient-mailbox sending.
                    If tbDestinataire.Text = pat_ins.ins_histo(0).num_identifiant + pat_ins.ins_histo(0).cle + "@patient.mssante.fr" And Not infos.auto_trans_MSS_pat Then
                        teleservices_librairie.afficherPopUp("Ce Patient n'Autorise pas l'Envoi via MsSanté", PopupErreurType.Warning, "")
                        tbDestinataire.Text = ""
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Exit Sub

                    End If
                End If
            End If
            ' Any address outside the patient domain counts as a professional mailbox, so the
            ' professional-sending consent is required for it.
            If Not tbDestinataire.Text.Contains("@patient.mssante.fr") And Not infos.auto_trans_MSS_med Then
                teleservices_librairie.afficherPopUp("Ce Patient n'Autorise pas l'Envoi via MsSanté Professionel", PopupErreurType.Warning, "")
                tbDestinataire.Text = ""
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If

        End If
        destinataire = tbDestinataire.Text
        ' A patient address is enriched with the current patient's directory data, and the typed
        ' address overrides its mail field.
        If destinataire.Contains("@patient.mssante.fr") Then
            Dim infosPat = accesMSSante.getDestinataireFromPatientCourant()
            infosPat.mailMsSante = destinataire
            dests.Add(infosPat)


        End If
        ' When neither a directory pick nor a patient entry exists, a bare entry carrying only the
        ' typed mail keeps dests non-empty.
        If Me.dests.Count = 0 Then

            Dim newDest = New DMPLibrary.Tools.CDAReader.annuaireSante()
            newDest.mailMsSante = tbDestinataire.Text
            Me.dests.Add(newDest)
        End If
        If cbTypeDoc.SelectedIndex >= 0 Then
            For i = 0 To structures_publiques_generales.typesDoc.Length - 1
                ' Combo items are built as "displayName (code)", so the selected text is matched
                ' back to its table entry in that same format; if several match, the last one
                ' wins.
                If structures_publiques_generales.typesDoc(i).displayName + " (" + structures_publiques_generales.typesDoc(i).code + ")" = cbTypeDoc.Text Then
                    Me.typeDocRole = structures_publiques_generales.typesDoc(i)
                End If
            Next
        End If
        Me.accuseReception = Me.cbReception.Checked


        Me.Close()
    End Sub

    ''' <summary>
    ''' Clearing destinataire makes recupererDestinataireMsSante return Nothing, since its length
    ''' check fails on an empty string.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles btCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.destinataire = ""
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns True only when the patient record holds a 15-character social security number whose
    ''' last two digits match the key computed from the first 13, a 10-character birth date exists,
    ''' and the confirmation dialog returns OK; every other path shows the warning and returns
    ''' False.
    ''' </summary>
    Function gereSansINSQualifie() As Boolean
        gereSansINSQualifie = False

        ' The TELTAREX application never offers this fallback.
        If structures_publiques_generales.nomApplication.ToUpper = "TELTAREX" Then
            teleservices_librairie.afficherPopUp("Pas d'INS Qualifié pour ce patient, veuillez lancer la vérification de l'INS auparavant", PopupErreurType.Warning, "")
            gereSansINSQualifie = False

            Exit Function
        End If
        Dim pt = teleservices_librairie.getRecordsetPatientCourant()

        Dim secu As String = fonctionsCommunes.videsinull(pt.Fields("secu"))
        ' Spaces are removed before the length test, so a number typed in spaced groups still
        ' reaches 15 characters.
        secu = Trim(secu.Replace(" ", ""))
        If secu.Length = 15 Then
            If fonctionsCommunes.getCleNir(Strings.Left(secu, 13)) = Strings.Right(secu, 2) And fonctionsCommunes.videsinull(pt.Fields("dnaiss")).Length = 10 Then
                Dim recupinsweb As New AlerteInfosPatient()
                Dim sx = fonctionsCommunes.videsinull(pt.Fields("Sexe"))
                ' The record's H/F code is mapped to the labels the confirmation dialog shows; any
                ' other value, including an empty one, becomes the indeterminate label.
                If sx = "H" Then
                    recupinsweb.sexe = "Masculin"
                ElseIf sx = "F" Then
                    recupinsweb.sexe = "Féminin"
                Else
                    recupinsweb.sexe = "Indéterminé"
                End If

                recupinsweb.dateNaiss = fonctionsCommunes.videsinull(pt.Fields("dnaiss"))
                If recupinsweb.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    ' The fallback address uses the full 15-character number, including its key,
                    ' as the mailbox part.
                    tbDestinataire.Text = secu & "@patient.mssante.fr"
                    gereSansINSQualifie = True
                End If

            Else
                teleservices_librairie.afficherPopUp("Pas d'INS Qualifié pour ce patient, veuillez lancer la vérification de l'INS auparavant", PopupErreurType.Warning, "")
            End If
        Else
            teleservices_librairie.afficherPopUp("Pas d'INS Qualifié pour ce patient, veuillez lancer la vérification de l'INS auparavant", PopupErreurType.Warning, "")
        End If
        ' Reached by all paths that opened the recordset; the early exit above returns before any
        ' recordset is opened.
        pt.Close()
    End Function
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' The INI setting defaults to 1 when absent, so the INS-based address is the default path
        ' and the telsup4 field is used only when the setting is explicitly changed.
        If DeclareCS32.GetPrivateProfileInt("MAIL", "MsSante", 1, structures_publiques_generales.Filenameini) = 1 Then


            Dim identite_patient = teleservices_lib_dmp.getIndividusINS(teleservices_librairie.getIdentifiantPatientCourant())
            If identite_patient Is Nothing Then
                forceSansIns = gereSansINSQualifie()
                Exit Sub
            Else
                If identite_patient.ins_histo.Count > 0 Then
                    ' Only a qualified status on the first history entry yields a direct address;
                    ' a missing identity, an empty history or any other status falls back to
                    ' gereSansINSQualifie.
                    If identite_patient.ins_histo(0).statut <> Structures_publiques_services.statutIdentite.Qualifiee Then
                        forceSansIns = gereSansINSQualifie()
                        Exit Sub
                    Else
                        tbDestinataire.Text = identite_patient.ins_histo(0).num_identifiant + identite_patient.ins_histo(0).cle + "@patient.mssante.fr"
                    End If
                Else
                    forceSansIns = gereSansINSQualifie()
                    Exit Sub

                End If
            End If
        Else

            Dim pt = teleservices_librairie.getRecordsetPatientCourant()
            tbDestinataire.Text = pt.Fields("telsup4").Value
            pt.Close()

        End If
    End Sub

    ''' <summary>
    ''' typeDocForce names a code to preselect, and bloquer decides whether the combo stays locked
    ''' on it.
    ''' </summary>
    Sub New(Optional ByVal typeDocForce As String = "", Optional bloquer As Boolean = True)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' The type table is loaded once into a shared field, so later instances reuse it; the
        ' second Nothing test below reports a failed load.
        If structures_publiques_generales.typesDoc Is Nothing Then
            structures_publiques_generales.typesDoc = Tables.chargerTable("JDV_J66-TypeCode-DMP.xml")
        End If

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Dim pt = teleservices_librairie.getRecordsetPatientCourant()

        ' Without a patient record, only the directory search is offered; otherwise each button
        ' follows the matching patient consent flag.
        If pt Is Nothing OrElse pt.EOF Then
            Button3.Enabled = False
            Button4.Enabled = True
        Else

            Button3.Enabled = fonctionsCommunes.truesinull(pt.Fields("auto_trans_MSS_pat"))
            Button4.Enabled = fonctionsCommunes.truesinull(pt.Fields("auto_trans_MSS_med"))

        End If

        If structures_publiques_generales.typesDoc Is Nothing Then
            MsgBox("Erreur la table JDV_J66-TypeCode-DMP.xml n'existe pas, vérifiez votre installation")
        Else

            For i = 0 To structures_publiques_generales.typesDoc.Length - 1
                If structures_publiques_generales.typesDoc(i) IsNot Nothing Then
                    ' Listed codes and code prefixes are kept out of the choices, and the forced
                    ' code is also left out here so forcerTypeDocument can add it itself.
                    If Not ((structures_publiques_generales.typesDoc(i).code.StartsWith("DOCPAT") Or
                        structures_publiques_generales.typesDoc(i).code.StartsWith("PRESC-") Or
                        structures_publiques_generales.typesDoc(i).code = "REMB" Or
                        structures_publiques_generales.typesDoc(i).code = "SYNTH" Or
                        structures_publiques_generales.typesDoc(i).code = "11369-6" Or
                        structures_publiques_generales.typesDoc(i).code = "34112-3" Or
                        structures_publiques_generales.typesDoc(i).code = "57833-6" Or
                        structures_publiques_generales.typesDoc(i).code = "61357-0" Or
                        structures_publiques_generales.typesDoc(i).code = "67851-6" Or
                        structures_publiques_generales.typesDoc(i).code = "80820-4" Or
                        structures_publiques_generales.typesDoc(i).code = "86531-1" Or
                        structures_publiques_generales.typesDoc(i).code = "93024-8" Or
                        structures_publiques_generales.typesDoc(i).code = "E1762" Or
                        structures_publiques_generales.typesDoc(i).code = "88348-8" Or
                        structures_publiques_generales.typesDoc(i).code = "83981-1" Or
                        structures_publiques_generales.typesDoc(i).code = "75468-9") And
                         structures_publiques_generales.typesDoc(i).code <> typeDocForce) Then
                        Me.cbTypeDoc.Items.Add(structures_publiques_generales.typesDoc(i).displayName + " (" + structures_publiques_generales.typesDoc(i).code + ")")
                    End If
                End If
            Next
        End If
        ' Runs after the combo is filled, since forcerTypeDocument checks the combo's items before
        ' selecting.
        If typeDocForce.Length > 0 Then
            forcerTypeDocument(typeDocForce, bloquer)
        End If
    End Sub

    Private Sub destinataireMsSante_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The factory sets destinataire after construction but before ShowDialog, so Load sees the
        ' preset value.
        tbDestinataire.Text = destinataire
    End Sub

    ''' <summary>
    ''' Finds the entry whose code equals codeType, adds its label to the combo if absent, records
    ''' it in typeDocRole and locks the combo when bloquer is True; the selection ends up set
    ''' through the combo's Text, matching the label format the OK handler parses.
    ''' </summary>
    Private Sub forcerTypeDocument(codeType As String, Optional bloquer As Boolean = True)

        Dim indexCp = -1
        If structures_publiques_generales.typesDoc IsNot Nothing Then

            For i = 0 To structures_publiques_generales.typesDoc.Length - 1


                If structures_publiques_generales.typesDoc(i) IsNot Nothing Then
                    If Not ((structures_publiques_generales.typesDoc(i).code.StartsWith("DOCPAT") Or
                        structures_publiques_generales.typesDoc(i).code.StartsWith("PRESC-") Or
                        structures_publiques_generales.typesDoc(i).code = "REMB" Or
                        structures_publiques_generales.typesDoc(i).code = "SYNTH" Or
                        structures_publiques_generales.typesDoc(i).code = "11369-6" Or
                        structures_publiques_generales.typesDoc(i).code = "34112-3" Or
                        structures_publiques_generales.typesDoc(i).code = "57833-6" Or
                        structures_publiques_generales.typesDoc(i).code = "61357-0" Or
                        structures_publiques_generales.typesDoc(i).code = "67851-6" Or
                        structures_publiques_generales.typesDoc(i).code = "80820-4" Or
                        structures_publiques_generales.typesDoc(i).code = "86531-1" Or
                        structures_publiques_generales.typesDoc(i).code = "93024-8" Or
                        structures_publiques_generales.typesDoc(i).code = "E1762" Or
                        structures_publiques_generales.typesDoc(i).code = "88348-8" Or
                        structures_publiques_generales.typesDoc(i).code = "83981-1" Or
                        structures_publiques_generales.typesDoc(i).code = "75468-9") And
                         structures_publiques_generales.typesDoc(i).code <> codeType) Then
                        ' Counts entries kept by the same filter as the constructor, so indexCp
                        ' tracks positions in the combo as it was filled.
                        indexCp += 1
                    End If


                    If structures_publiques_generales.typesDoc(i).code = codeType Then
                        If Not cbTypeDoc.Items.Contains(structures_publiques_generales.typesDoc(i).displayName + " (" + structures_publiques_generales.typesDoc(i).code + ")") Then
                            i = Me.cbTypeDoc.Items.Add(structures_publiques_generales.typesDoc(i).displayName + " (" + structures_publiques_generales.typesDoc(i).code + ")")
                        End If

                        Me.cbTypeDoc.SelectedIndex = indexCp
                        Me.cbTypeDoc.Enabled = Not bloquer
                        Me.typeDocRole = structures_publiques_generales.typesDoc(i)
                        Me.cbTypeDoc.Text = structures_publiques_generales.typesDoc(i).displayName + " (" + structures_publiques_generales.typesDoc(i).code + ")"

                        Exit For
                    End If
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' Shows the directory search modally, then takes an address from the chosen entry's own mail
    ''' or from a lookup by national identifier.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click

        Dim mailsTrouves As New List(Of String)()
        Dim rechercheAnnuaire = New rechercheAnnuaire

        rechercheAnnuaire.ShowDialog()
        If rechercheAnnuaire.infosMedecin IsNot Nothing Then
            If fonctionsCommunes.videsinothing(rechercheAnnuaire.infosMedecin.mailMsSante).Length > 0 Then
                mailsTrouves.Add(rechercheAnnuaire.infosMedecin.mailMsSante)
            Else
                If fonctionsCommunes.videsinothing(rechercheAnnuaire.infosMedecin.IdentificationNationalePP).Length > 0 Then
                    Dim mails = accesMSSante.rechercherMailsMedecinParId(rechercheAnnuaire.infosMedecin.IdentificationNationalePP)
                    For Each medecin As DMPLibrary.Tools.CDAReader.annuaireSante In mails
                        mailsTrouves.Add(medecin.mailMsSante)

                    Next
                Else
                    accesMSSante.rechercherMedecin(rechercheAnnuaire.infosMedecin.nom & " " & rechercheAnnuaire.infosMedecin.prenom)
                End If
            End If
            ' Only the first address found goes into the text box, and the chosen entry is added
            ' to dests only when some address was found.
            If mailsTrouves.Count > 0 Then
                tbDestinataire.Text = mailsTrouves(0)
                Dim medecin As DMPLibrary.Tools.CDAReader.annuaireSante = rechercheAnnuaire.infosMedecin
                If (medecin.nom.ToUpper = "GENE RPPS" And medecin.prenom.ToUpper = "ALAIN") Then
                    medecin.tel = "0100000000"
                    medecin.IdentificationNationalePP = "899900093586"
                End If

                Me.dests.Add(medecin)
            End If

        End If

    End Sub

    Public Shared Function recupererDestinataireMsSante(codeType As String, Optional bloquer As Boolean = True, Optional destinataire As String = "") As destinataireMsSante
        Dim rd = New destinataireMsSante(codeType, bloquer)
        rd.destinataire = destinataire
        rd.ShowDialog()
        If rd.destinataire.Length < 5 Then
            Return Nothing
        End If

        If Not rd.destinataire.Contains("@") Then
            Return Nothing
        End If
        If Not rd.destinataire.Contains(".") Then
            Return Nothing
        End If

        Return rd
    End Function

End Class
