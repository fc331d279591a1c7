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
		vitpresente = True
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
End Class
