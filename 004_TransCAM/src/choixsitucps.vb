' Lets the user pick one exercise situation of the inserted card, see its details, mark it
' deactivated on this workstation, and then load the practitioner context for it. Load fills List1
' from situcps, and list index i always maps to situcps(i + 1). Choosing an entry fills Text1.
' Confirming through Command1 or a double-click runs the checks, sets situec and then calls the
' loading routines in a fixed order. A situation counts as deactivated when the "general" section
' of tcecini holds its Fields(8) value followed by "desactivee", set to 1.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class choixsitucps
	Inherits System.Windows.Forms.Form
	
	Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim tempsitucps, i As Short
        Dim rc As Object
        Dim Rep As Object
		' The list is zero-based and situcps starts at 1, so list entry 0 is situcps(1).
		tempsitucps = List1.SelectedIndex + 1

        'Verif effectuée quelque soit le mode
        If GetPrivateProfileint("general", situcps(tempsitucps).Fields(8) & "desactivee", 0, tcecini) = 1 Then
            rc = MsgBox("Cette situation est désactivée sur ce poste" & vbCrLf & "Utilisez une autre situation d'exercice")
            Exit Sub
        End If

		' Specialty "99" goes through cpsremplacantouCS, and a negative result clears
		' identtableprat and situec and removes the card. Any other specialty is refused when
		' health-centre mode is on.
		If (situcps(tempsitucps).Fields(13)) = "99" Then
            If cpsremplacantouCS(tempsitucps) < 0 Then MsgBox("Cette situation ne peut être utilisée actuellement") : identtableprat = 0 : situec = 0 : enleve_cps() : Exit Sub
        ElseIf modecentredesante Then
            identtableprat = 0 : MsgBox("Mode CENTRE de SANTE : TransCAM n'accepte que les cartes centre de santé dans ce mode") : enleve_cps() : Exit Sub
        End If
        'Si la spécialité présente dans les paramètres n'est pas la meme que la spécialité de la carte on gère l'erreur
        If Not verifspecialitevalide(Val(situcps(List1.SelectedIndex + 1).Fields(13))) Then Exit Sub
		' situec is set only once every check has passed, so an earlier Exit Sub leaves the
		' current situation alone, except on the "99" path, which clears it.
		situec = tempsitucps
		
		' cpspresente stays at -1 while loading and is set to 0 only around enregcps.
		cpspresente = - 1
		
		' Processes pending window messages 100 times before the loading starts.
		For i = 1 To 100
			Application.DoEvents()
		Next 
		nomcps = bloc1cps.Fields(5)
        typps = dettypps(CShort(situcps(situec).Fields(13)))
        ' The specialty is passed as a number through Val, so a leading zero in the code makes no
        ' difference.
        Call SPrest.SP_Init(bdd, Val(situcps(situec).Fields(13)), 3, 3) 'Initialisation de la libétothèque.
		ecccps = 0 'chargement de la table horaire des prestations
		chargementprestanuitferie()
		detlibspe()
		chdonfds() 'chargement des param par defaut
		cpspresente = 0
		Call enregcps(situec)
		cpspresente = - 1
		chargementcaissepraticien()
        ChargementOptionsPraticien()
        Call chargermutuellesspecialite()
		' Close does not leave the method, so the resets after it still run.
		Me.Close()
        initparfds() 'remises à 0 de variables
        initfds() 'init des variables fds
		oklirecps = 0
		Me.Close()
	End Sub
	
	''' <summary>
	''' End stops the process at once, so resources are released on the same line first.
	''' </summary>
	Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Dim i, j As Short
		ecccps = 0
		
		situec = 0
		MsgBox("Aucun praticien en cours ... arrêt de TransCAM")
        Call LibererResourcesAvantFermeture() : End
	End Sub
	
	''' <summary>
	''' Has no Handles clause, so it runs only when called directly. It clears ecccps and situec
	''' after closing.
	''' </summary>
	Sub Command3_Click()
		Me.Close()
		ecccps = 0
		situec = 0
	End Sub

    ''' <summary>
    ''' Refuses to deactivate the last active situation. For example, with three entries where two
    ''' are already deactivated, selecting the third leaves trouv False and shows the refusal. The
    ''' key is written only on Yes. The list label is not refreshed, so "(Désactivée)" appears only
    ''' the next time the form loads.
    ''' </summary>
    Private Sub desactiver_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles desactiver.Click
        Dim trouv As Boolean
        Dim rep As Object
        Dim i As Short
        Dim a As Object
        Dim b As Object
        Dim c As Object
        Dim tempsitucps As Short

        trouv = False
        tempsitucps = List1.SelectedIndex + 1
        ' Selecting a situation that is already deactivated does nothing, with no message.
        If GetPrivateProfileint("general", situcps(tempsitucps).Fields(8) & "desactivee", 0, tcecini) = 1 Then Exit Sub
        ' trouv becomes True as soon as any other entry is still active.
        For c = 0 To List1.Items.Count - 1
            If c <> List1.SelectedIndex Then
                If GetPrivateProfileint("general", situcps(c + 1).Fields(8) & "desactivee", 0, tcecini) = 0 Then
                    trouv = True
                End If
            End If
        Next c
        If trouv Then
            rep = MsgBox("Cette situation va être désactivée sur ce poste !!", vbYesNoCancel)
            If rep = MsgBoxResult.Yes Then
                a = WritePrivateProfileString("general", situcps(tempsitucps).Fields(8) & "desactivee", "1", tcecini)
            End If
        Else
            rep = MsgBox("On ne peut désactiver toutes les situations !!")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' ecccps is -1 while this form is open, and each exit path sets it back to 0. The loop stops
    ''' at indbcps - 1, so indbcps is one past the last situation.
    ''' </summary>
    Private Sub choixsitucps_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim desactivstring As String
        Dim i As Integer
        ecccps = - 1
        List1.Items.Clear()
        For i = 1 To indbcps - 1
            If GetPrivateProfileint("general", situcps(i).Fields(8) & "desactivee", 0, tcecini) = 0 Then
                desactivstring = ""
            Else
                desactivstring = " (Désactivée)"
            End If
            List1.Items.Add(situcps(i).Fields(5) & " " & situcps(i).Fields(12) & " " & situcps(i).Fields(8) & " " & bloc1cps.Fields(5) & " " & situcps(i).Fields(15) & desactivstring)
            If desactivstring = "" Then
                ' Preselects the first active entry. Setting SelectedIndex raises
                ' SelectedIndexChanged, which fills the details. If every entry is deactivated,
                ' nothing is selected.
                If List1.SelectedIndex = -1 Then
                    List1.SelectedIndex = List1.Items.Count - 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Text1 from scratch with the card holder's name from bloc1cps and then fields 1 to
    ''' 20 of the selected situation, one per line.
    ''' </summary>
    Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
        Frame1.Visible = True
        Text1.Text = ""
        Text1.Text = Text1.Text & "Nom : " & bloc1cps.Fields(5)
        Text1.Text = Text1.Text & vbCrLf & "Prénom : " & bloc1cps.Fields(6)
        Text1.Text = Text1.Text & vbCrLf & "Mode d'exercice : " & situcps(List1.SelectedIndex + 1).Fields(1)
        Text1.Text = Text1.Text & vbCrLf & "Statut d'exercice : " & situcps(List1.SelectedIndex + 1).Fields(2)
        Text1.Text = Text1.Text & vbCrLf & "Secteur d'activité : " & situcps(List1.SelectedIndex + 1).Fields(3)
        Text1.Text = Text1.Text & vbCrLf & "Type d'identifiant structure : " & situcps(List1.SelectedIndex + 1).Fields(4)
        Text1.Text = Text1.Text & vbCrLf & "Identifiant structure : " & situcps(List1.SelectedIndex + 1).Fields(5)
        Text1.Text = Text1.Text & vbCrLf & "Clé identifiant structure : " & situcps(List1.SelectedIndex + 1).Fields(6)
        Text1.Text = Text1.Text & vbCrLf & "Raison sociale structure : " & situcps(List1.SelectedIndex + 1).Fields(7)
        Text1.Text = Text1.Text & vbCrLf & "Identifiant de facturation :  " & situcps(List1.SelectedIndex + 1).Fields(8)
        Text1.Text = Text1.Text & vbCrLf & "Clé identifiant de facturation : " & situcps(List1.SelectedIndex + 1).Fields(9)
        Text1.Text = Text1.Text & vbCrLf & "Identifiant remplacant : " & situcps(List1.SelectedIndex + 1).Fields(10)
        Text1.Text = Text1.Text & vbCrLf & "Clé Identifiant remplacant : " & situcps(List1.SelectedIndex + 1).Fields(11)
        Text1.Text = Text1.Text & vbCrLf & "Code convention : " & situcps(List1.SelectedIndex + 1).Fields(12)
        Text1.Text = Text1.Text & vbCrLf & "Code spécialité : " & situcps(List1.SelectedIndex + 1).Fields(13)
        Text1.Text = Text1.Text & vbCrLf & "Zone tarifaire : " & situcps(List1.SelectedIndex + 1).Fields(14)
        Text1.Text = Text1.Text & vbCrLf & "Zone IK : " & situcps(List1.SelectedIndex + 1).Fields(15)
        Text1.Text = Text1.Text & vbCrLf & "Agrément 1 : " & situcps(List1.SelectedIndex + 1).Fields(16)
        Text1.Text = Text1.Text & vbCrLf & "Agrément 2 : " & situcps(List1.SelectedIndex + 1).Fields(17)
        Text1.Text = Text1.Text & vbCrLf & "Agrément 3 : " & situcps(List1.SelectedIndex + 1).Fields(18)
        Text1.Text = Text1.Text & vbCrLf & "Habilitation à signer des FSE : " & situcps(List1.SelectedIndex + 1).Fields(19)
        Text1.Text = Text1.Text & vbCrLf & "Habilitation à signer des lots : " & situcps(List1.SelectedIndex + 1).Fields(20)

    End Sub

    ''' <summary>
    ''' A double-click goes through the same checks and loading as the confirm button.
    ''' </summary>
    Private Sub List1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.DoubleClick
        Call Command1_Click(Command1, New System.EventArgs())
    End Sub
End Class
