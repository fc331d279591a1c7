Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The choice of the beneficiary among those of the Vitale card just read (1 to indbvit - 1).
''' OK loads the chosen one as the single-beneficiary read does: benec, the card data, the
''' patient file. The lower panel shows the complementary contract (TPACS_AffichecontratCB) and
''' the ADR answer (appel_adr).
''' </summary>
Friend Class choixbenvit
	Inherits System.Windows.Forms.Form

	Private Sub choixbenvit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Listebenef.Items.Clear()
		For i As Short = 1 To indbvit - 1
			Listebenef.Items.Add(Trim(VITALE.benef(i).Fields(VITALE_NOM_PATRO)) & " " & Trim(VITALE.benef(i).Fields(VITALE_PRENOM)) & "  " & Mid(VITALE.benef(i).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid(VITALE.benef(i).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid(VITALE.benef(i).Fields(VITALE_DATE_NAISSANCE), 1, 4))
		Next
		If Listebenef.Items.Count > 0 Then Listebenef.SelectedIndex = 0
	End Sub

	Private Sub Listebenef_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Listebenef.SelectedIndexChanged
		If Listebenef.SelectedIndex < 0 Then Exit Sub
		TPACS_AffichecontratCB(Me, Listebenef.SelectedIndex + 1, "")
		' The rights of the beneficiary on the card's reading date, asked of ADRi (its wait and error shown below).
		Dim libelle As String = ""
		appel_adr(Me, Listebenef.SelectedIndex + 1, interface_entree_vitale.getDateLectureVitale(libelle))
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click, Listebenef.DoubleClick
		If Listebenef.SelectedIndex < 0 Then Exit Sub
		Teleservices.Vitale_declaration.vitpresente = True
		vitale_presente = True
		benec = Listebenef.SelectedIndex + 1
		charger_donnees_vitale(benec)
		patient_base.rechercher_patient_vitale(benec)
		Formsoin.FormSoin_Instance.chdonfds()
		' The beneficiary's attending doctor, asked of IMTi: the care sheet shows it when it comes back (retourIMT).
		Teleservices.AccesIMT.appel_imt(Formsoin.FormSoin_Instance, AddressOf interface_librairie.retourIMT, benec, Date.Today)
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub

    ' The ACS contract's box of the beneficiary chosen (004's TPACS held it; the library's TPACS knows no screen of the program).
    Public Sub TPACS_AffichecontratCB(ByVal f As choixbenvit, ByVal ind As Short, ByVal type As String, Optional ByVal seulementtexte As Boolean = False)
        f.LabCMU.Text = "TPI ACS Contrat " & type
        f.Frame2.Text = "TPI ACS Contrat " & type

        ' With seulementtexte set, only the captions change and every field keeps its content.
        If Not seulementtexte Then
            If optionTPACS = 0 Then
                f.Frame2.Visible = True

                facfse.ident.mutuelleforcee = False
                f.Text3.Text = "RO"
                Select Case type
                    Case "A"
                        f.Text2.Text = NO_CONTRAT_ACS_A
                        contratcarte = NO_CONTRAT_ACS_A
                    Case "B"
                        f.Text2.Text = NO_CONTRAT_ACS_B
                        contratcarte = NO_CONTRAT_ACS_B
                    Case "C"
                        f.Text2.Text = NO_CONTRAT_ACS_C
                        contratcarte = NO_CONTRAT_ACS_C
                    ' An unknown type leaves Text2 and contratcarte unchanged.
                    Case Else
                End Select
                f.Text1.Text = ""
                f.Text7.Text = ""
                f.Text10.Text = "U"
                f.Text8.Text = cvdatejjmmaaaa(VITALE.benef(ind).Fields(VITALE_DEBUT_SERVICE_AMO))
                f.Text9.Text = cvdatejjmmaaaa(VITALE.benef(ind).Fields(VITALE_FIN_SERVICE_AMO))
            Else
                f.Text1.Text = ""
                f.Text7.Text = ""
                f.Text3.Text = ""
                f.Text4.Text = ""
                f.Text5.Text = ""
                f.Text6.Text = ""
                f.Frame2.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The tooltip shows texteErreurADR, so that text must be set before this is called.
    ''' </summary>
    Public Sub afficherErreur(ByRef parentForm As choixbenvit)
        If erreurAdr = adrErreurType.ValeurInconnueRetournée Then
            parentForm.Label_ADR.Text = "Valeur Inconnue retournée par ADR"
        Else
            parentForm.Label_ADR.Text = "Erreur ADR"
        End If
        parentForm.adrErreurToolTip.SetToolTip(parentForm.Label_ADR, texteErreurADR)
        parentForm.Label_ADR.ForeColor = System.Drawing.Color.Red
        parentForm.Label_ADR.Visible = True
        parentForm.PictureBox_ADR.Visible = True
        parentForm.PictureBox_ADR.ImageLocation = "Images/adri - ombrelle_small_Erreur_adr2.png"
    End Sub

    ''' <summary>
    ''' The window whose beneficiary ADR is being asked about; retour_adr reports the answer there.
    ''' </summary>
    Private formulaireAdr As choixbenvit

    ''' <summary>
    ''' Called on the window's thread when the ADR call ends: the wait bar goes, and a call that
    ''' did not succeed is shown on the window.
    ''' </summary>
    Sub retour_adr()
        formulaireAdr.ProgressADR.Visible = False
        If statutAdr <> statutAdrType.Succès Then afficherErreur(formulaireAdr)
    End Sub

    ''' <summary>
    ''' Appel ADR
    ''' </summary>
    ''' <param name="parentForm">la forme qui a lancé l'appel</param>
    ''' <param name="benec">indice du bénéficiaire dans la Vitale</param>
    Public Sub appel_adr(ByRef parentForm As choixbenvit, ByVal benec As Integer, dateReference As Date)
        Dim adrAppel As AppelTeleserviceStructure

        ' Selecting the beneficiary already queried does not call the service again.
        ' currentAdrBeneficiaire is set below, before the call, so a repeat click during a pending
        ' call is also ignored.
        If currentAdrBeneficiaire = benec Then
            Exit Sub
        End If

        ' While the call is pending, the error label is hidden and the progress bar is shown on
        ' top.
        parentForm.adrErreurToolTip.SetToolTip(parentForm.Label_ADR, "Attente du service ADR")
        parentForm.Label_ADR.Visible = False
        parentForm.ProgressADR.Visible = True
        parentForm.ProgressADR.BringToFront()

        currentAdrBeneficiaire = benec
        formulaireAdr = parentForm

        ' Snapshots the card values into the ADR_VITALE_* copies before the call, so
        ' mettreAJourAvecAdr(False) can restore the card data afterwards.
        initializeADRMutuelleFromVitale(False)

        initializeADRStructuresFromVitale(False)

        adrAppel = New AppelTeleserviceStructure
        adrAppel.nirAssure = VITALE.assure.Fields(VITALE_NUMERO_IMMAT)
        adrAppel.cle_nir_assure = VITALE.assure.Fields(VITALE_CLE_MATRICULE)
        adrAppel.dateNaissance = VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE)
        adrAppel.dateReference = dateReference
        adrAppel.regime = VITALE.assure.Fields(VITALE_CODE_REGIME)
        adrAppel.code_caisse = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
        adrAppel.code_centre = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
        adrAppel.rang = VITALE.benef(benec).Fields(VITALE_RANG_GEMELLAIRE)
        ' utilisons la vitale, cela sera une indication pour ADR d'utiliser le contrat de la vitale
        adrAppel.useVitale = True
        adrAppel.numserie_vitale = VITALE.assure.Fields(VITALE_NUMERO_SERIE)
        adrAppel.nir_beneficiaire = VITALE.benef(benec).Fields(VITALE_NIR_CERTIFIE)
        adrAppel.cle_nir_beneficiaire = VITALE.benef(benec).Fields(VITALE_CLE_NIR_CERTIFIE)
        adrAppel.date_certification = VITALE.benef(benec).Fields(VITALE_DATE_NIR_CERTIFIE)
        adrAppel.synchronizingObject = parentForm
        'ce rappel sera appellé de manière synchrone lorsque l'appel à ADR sera interrompu 
        adrAppel.callbackSpecifique = AddressOf retour_adr
        ' The call is asynchronous: this sub returns before any answer, and the result arrives
        ' through retour_adr.
        adrAppel.synchrone = False
        adrAppel.forcerAppelDuService = True
        ' The rights query of the teleservices (the answer in ADR_infos, its state in statutAdr).
        Teleservices.accesAdr.AppelerAdr(adrAppel)

        Return
    End Sub
End Class
