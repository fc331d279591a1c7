''' <summary>
''' Collects an insured person's NIR and key, birth date and scheme code, plus an optional fund,
''' centre, twin rank and certified beneficiary NIR, then runs the teleservices rights lookup
''' without a Vitale card. The TextChanged handlers recolour fields red or normal as the user types.
''' Adr_Button_Click, also reached from OK_bt, repeats the hard checks, stops with a message at the
''' first failure, then fills an AppelTeleserviceStructure and calls AppelerAdr. ParentRect must be
''' set before the form loads so Load can centre it, and useAdr records which path the user took.
''' </summary>
Public Class FrmNouveauPatientAdr
    ''' <summary>
    ''' Load resets this to False, and so does the no-address button; it becomes True as soon as the
    ''' lookup button is pressed, even if a later check stops the lookup and leaves the form open.
    ''' </summary>
    Public useAdr As Boolean = False
    ''' <summary>
    ''' Load centres the form on this rectangle. If it is left at its default (all zero), the centre
    ''' is (0,0), the computed X and Y go negative, and both are clamped to 0, so the form opens at
    ''' the top-left corner.
    ''' </summary>
    Public ParentRect As System.Drawing.Rectangle
    Public nomFamille As String = ""
    Public prenom As String = ""
    Public intituleAdresse As String = ""
    Public rue As String = ""
    Public codePostal As String = ""
    Public qualite As String = ""
    Public ville As String = ""
    Public regime As String = ""
    Public caisse As String = ""
    Public centre As String = ""
    Public code_gestion As String = ""
    Public codeAld As String = ""
    Public codeSituation As String = ""

    Private Sub Sans_Adr_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sans_Adr_Button.Click
        useAdr = False

        Me.Close()
    End Sub

    Private Sub Adr_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Adr_Button.Click
        Dim dateNaissance As String
        Dim numAssure As String
        Dim numBeneficiaire As String
        Dim appelParam As AppelTeleserviceStructure

        ' This is set before validation, so a failed check below still leaves useAdr True.
        useAdr = True
        'On vérifie le NIR et la clé de l'assuré
        If Teleservices.fonctionsCommunes.isNirEtCleValide(NumAssureTextBox.Text, cleTextBox.Text) = False Then
            MsgBox("Attention : numéro d'assuré ou clé non valide!")
            Exit Sub
        End If
        'On vérifie le NIR et la clé du NIR de bénéficiaire certifié
        If NirCertifieTextBox.Text.Length > 0 Then
            If Teleservices.fonctionsCommunes.isNirEtCleValide(NirCertifieTextBox.Text, CleNirCertifieTextBox.Text) = False Then
                MsgBox("Attention : nir certifié ou clé de nir certifié non valide!")
                Exit Sub
            End If
        End If

        'Nir : on supprime les espaces
        numAssure = NumAssureTextBox.Text
        numAssure = numAssure.Replace(" ", "")
        numBeneficiaire = NirCertifieTextBox.Text
        numBeneficiaire = numBeneficiaire.Replace(" ", "")
        'La date de naissance est au format XML : AAAA-MM-JJ
        dateNaissance = Teleservices.accesAdr.getXMLDateFromText(DateNaissanceTextBox.Text, True)
        ' An empty result ends the method without a message of its own here, and the form stays
        ' open.
        If dateNaissance.Length = 0 Then Exit Sub
        'On vérifie la validité du code régime
        If Not IsNumeric(RegimeTextBox.Text) Or RegimeTextBox.Text.Length <> 2 Then
            MsgBox("Attention : format de code regime non valide, il doit être présenté au format numérique sur 2 caractères!")
            Exit Sub
        End If
        'Si nous avons tous les éléments pour appeler le sous-système ADR
        appelParam = New AppelTeleserviceStructure
        appelParam.nirAssure = numAssure
        appelParam.cle_nir_assure = cleTextBox.Text
        appelParam.dateNaissance = dateNaissance
        'On calcule la date de référence à utiliser
        Dim dateTmp As String = ""
        Dim dateReference As Date
        ' The reference date comes from the global practitioner type, the current situation
        ' record, the AMO reference date, the prescription date and the first entry's date.
        dateReference = determinedatelecturevitale(typps, situcps(situec).Fields(13), date_de_reference_AMO, facfse.ident.datpres, saisiefse(0).datesaisie, dateTmp)
        appelParam.dateReference = dateReference
        appelParam.regime = RegimeTextBox.Text
        ' The fund code is passed only when it is three numeric characters with a value above
        ' zero. The default "000" set in Load is numeric and three long, but 0 is not above 0, so
        ' the code is left unset.
        If IsNumeric(CodeCaisseTextBox.Text) And CodeCaisseTextBox.Text.Length = 3 Then
            If Convert.ToInt32(CodeCaisseTextBox.Text) > 0 Then
                appelParam.code_caisse = CodeCaisseTextBox.Text
            End If
        End If
        ' The centre code follows the same rule with four characters, so the default "0000" is not
        ' passed either.
        If IsNumeric(CodeCentreTextBox.Text) And CodeCentreTextBox.Text.Length = 4 Then
            If Convert.ToInt32(CodeCentreTextBox.Text) > 0 Then
                appelParam.code_centre = CodeCentreTextBox.Text
            End If
        End If
        appelParam.rang = rangGemTextBox.Text
        appelParam.useVitale = False
        appelParam.numserie_vitale = ""
        ' Both beneficiary fields are filled only when a certified NIR was typed, and its key was
        ' already checked above.
        If numBeneficiaire.Length > 0 Then
            appelParam.nir_beneficiaire = numBeneficiaire
            appelParam.cle_nir_beneficiaire = CleNirCertifieTextBox.Text
        End If
        ' The call is marked synchronous, uses this form as its synchronizing object and has no
        ' specific callback.
        appelParam.synchronizingObject = Me
        appelParam.callbackSpecifique = Nothing
        appelParam.synchrone = True
        appelParam.forcerAppelDuService = False
        ' The rights query of the teleservices, which leaves its answer where the patient screen reads it (ADR_infos).
        Teleservices.accesAdr.AppelerAdr(appelParam)
        ' Unless statutAdr reads EnErreur, every difference category of frmDifferencesAdr is
        ' switched on.
        If statutAdr <> statutAdrType.EnErreur Then
            frmDifferencesAdr.useToutesDifferences = True
            frmDifferencesAdr.useDifferencesGenerales = True
            frmDifferencesAdr.useDifferencesAssuranceMaladie = True
            frmDifferencesAdr.useDifferencesMutuelle = True
            frmDifferencesAdr.useDifferencesAt = True
            frmDifferencesAdr.useDifferencesCouverture = True
        End If
        ' The dialog closes whether or not the lookup failed (closed, not hidden: Mono leaves the owner
        ' of a modal dialog disabled when the dialog is only hidden; a closed modal dialog stays readable).
        Me.Close()
    End Sub
    Private Sub DateNaissanceTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateNaissanceTextBox.TextChanged

        ' The text is replaced with trtdatechange's result for the box, and the colour is then set
        ' from IsDate on that new text.
        DateNaissanceTextBox.Text = trtdatechange(DateNaissanceTextBox)

        If Not IsDate(DateNaissanceTextBox.Text) Then
            DateNaissanceTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
        Else
            DateNaissanceTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        End If
    End Sub

    Private Sub rangGemTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rangGemTextBox.KeyPress
        'On ne peut entrer que des chiffres dans le rang gémellaire
        If IsNumeric(e.KeyChar) Then
            ' A digit key sets the box's text to that single digit.
            rangGemTextBox.Text = e.KeyChar
        End If
    End Sub

    Private Sub NumAssureTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumAssureTextBox.TextChanged
        ' Reassigning Text moves the caret, so the next line puts it back at the end to let typing
        ' continue.
        NumAssureTextBox.Text = trtNIRChange(NumAssureTextBox.Text)
        NumAssureTextBox.SelectionStart = NumAssureTextBox.Text.Length
        ' The pair is only recoloured once a key has been typed, so an NIR entered before its key
        ' does not turn red.
        If cleTextBox.Text.Length > 0 Then
            If Teleservices.fonctionsCommunes.isNirEtCleValide(NumAssureTextBox.Text, cleTextBox.Text) Then
                NumAssureTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
                cleTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
            Else
                NumAssureTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
                cleTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
            End If
        End If
    End Sub

    Private Sub FrmNouveauPatientAdr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Formsoin.Panelpresc2.BackColor
        ' The narrow width is the designer's, scaled to the font (AutoScaleMode Font: 273 wide on
        ' Windows' font, wider under Mono's). FenetreEtendueBt widens it to show the extra fields.
        useAdr = False
        ' These colours are reset so that red left over from earlier input does not carry into
        ' this load.
        NumAssureTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        cleTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        DateNaissanceTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        Dim parentCenterTop As Double
        Dim parentCenterLeft As Double
        Dim childBounds As System.Drawing.Rectangle
        'Centrage de cette fenetre dans la fenetre appelante
        parentCenterTop = ParentRect.Top + (ParentRect.Height / 2)
        parentCenterLeft = ParentRect.Left + (ParentRect.Width / 2)
        childBounds = Me.Bounds
        childBounds.Y = CType(parentCenterTop - (childBounds.Height / 2), Integer)
        If childBounds.Y < 0 Then childBounds.Y = 0
        childBounds.X = CType(parentCenterLeft - (childBounds.Width / 2), Integer)
        If childBounds.X < 0 Then childBounds.X = 0
        Me.SetBounds(childBounds.X, childBounds.Y, childBounds.Width, childBounds.Height)
        ' These all-zero defaults count as "no fund" and "no centre" in Adr_Button_Click.
        CodeCaisseTextBox.Text = "000"
        CodeCentreTextBox.Text = "0000"
    End Sub

    Private Sub cleTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cleTextBox.Enter
        cleTextBox.SelectAll()
    End Sub

    Private Sub NumAssureTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumAssureTextBox.Enter
        NumAssureTextBox.SelectAll()
    End Sub

    Private Sub DateNaissanceTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateNaissanceTextBox.Enter
        DateNaissanceTextBox.SelectAll()
    End Sub

    Private Sub RegimeTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RegimeTextBox.Enter
        RegimeTextBox.SelectAll()
    End Sub

    Private Sub RegimeTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RegimeTextBox.TextChanged
        ' Red is shown only at two characters that are not numeric, so a single digit typed on the
        ' way to two stays in normal colour.
        If IsNumeric(RegimeTextBox.Text) = False And RegimeTextBox.Text.Length = 2 Then
            RegimeTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
        Else
            RegimeTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        End If
    End Sub

    Private Sub rangGemTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rangGemTextBox.TextChanged
        If IsNumeric(rangGemTextBox.Text) = False Then
            rangGemTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
        Else
            rangGemTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        End If
    End Sub

    Private Sub cleTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cleTextBox.TextChanged
        ' Unlike NumAssureTextBox_TextChanged, this check runs even when the key box is empty, so
        ' clearing the key turns both boxes red.
        If Teleservices.fonctionsCommunes.isNirEtCleValide(NumAssureTextBox.Text, cleTextBox.Text) Then
            cleTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
            NumAssureTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        Else
            cleTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
            NumAssureTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
        End If
    End Sub

    Private Sub FenetreEtendueBt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FenetreEtendueBt.Click
        ' The threshold of 350 lies between the narrow and the wide widths, so each click switches
        ' between the two. The step is the extra fields' width, from the key box's right edge to the
        ' certified NIR's (180 on Windows' font, scaled with the form's font).
        If Me.Width < 350 Then
            Me.Width = Me.Width + (NirCertifieTextBox.Right - cleTextBox.Right)
        Else
            Me.Width = Me.Width - (NirCertifieTextBox.Right - cleTextBox.Right)
        End If
    End Sub

    Private Sub NirCertifieTextBox_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles NirCertifieTextBox.TextChanged
        ' This uses the same reformat-then-caret-to-end sequence as the insured NIR box. The pair
        ' is only recoloured once a certified key has been typed.
        NirCertifieTextBox.Text = trtNIRChange(NirCertifieTextBox.Text)
        NirCertifieTextBox.SelectionStart = NirCertifieTextBox.Text.Length
        If CleNirCertifieTextBox.Text.Length > 0 Then
            If Teleservices.fonctionsCommunes.isNirEtCleValide(NirCertifieTextBox.Text, CleNirCertifieTextBox.Text) Then
                NirCertifieTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
                CleNirCertifieTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
            Else
                NirCertifieTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
                CleNirCertifieTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
            End If
        End If
    End Sub

    Private Sub CleNirCertifieTextBox_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles CleNirCertifieTextBox.TextChanged
        If Teleservices.fonctionsCommunes.isNirEtCleValide(NirCertifieTextBox.Text, CleNirCertifieTextBox.Text) Then
            CleNirCertifieTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
            NirCertifieTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        Else
            CleNirCertifieTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
            NirCertifieTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
        End If
    End Sub

    Private Sub CodeCaisseTextBox_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles CodeCaisseTextBox.TextChanged
        ' As with the scheme code, red appears only at full length (three characters) with
        ' non-numeric text.
        If IsNumeric(CodeCaisseTextBox.Text) = False And CodeCaisseTextBox.Text.Length = 3 Then
            CodeCaisseTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
        Else
            CodeCaisseTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        End If
    End Sub

    Private Sub CodeCentreTextBox_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles CodeCentreTextBox.TextChanged
        ' Red appears only at four characters with non-numeric text, matching the length that
        ' Adr_Button_Click requires.
        If IsNumeric(CodeCentreTextBox.Text) = False And CodeCentreTextBox.Text.Length = 4 Then
            CodeCentreTextBox.ForeColor = ColorTranslator.FromOle(vbRed)
        Else
            CodeCentreTextBox.ForeColor = ColorTranslator.FromOle(vbWindowText)
        End If
    End Sub

    Private Sub CleNirCertifieTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CleNirCertifieTextBox.Enter
        CleNirCertifieTextBox.SelectAll()
    End Sub

    Private Sub OK_bt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_bt.Click
        ' The OK button runs the same validation and lookup as the lookup button, passing along
        ' its own sender and event arguments.
        Adr_Button_Click(sender, e)
    End Sub
End Class
