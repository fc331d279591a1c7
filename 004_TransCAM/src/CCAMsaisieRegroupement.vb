Option Compare Text
Imports TransCAM_Library

Friend Class CCAMsaisieRegroupement
	Inherits System.Windows.Forms.Form
	
	Public code_ccam As String
	Public date_effet As Date
	Public libelle_origine As String
	Public valeur_origine As String
	
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		VerifSaisie()
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Me.Close()
	End Sub
	
	Public Sub Afficher()
		Combo1.Items.Clear()
		Me.libelle.Text = libelle_origine
		Me.effet.Text = date_effet.ToString("dd/MM/yyyy")
		
		Call ChargerCombo()
	End Sub
	
	''' <summary>
	''' The list is looked up by date_effet. After a reload the code picked before stays
	''' selected when the list still holds it; otherwise a code matching valeur_origine is.
	''' </summary>
	Public Sub ChargerCombo()
        Dim i As Integer
        Dim listeGroupes As List(Of interface_entree_CCAM.infosCodeRegroupement)
        listeGroupes = interface_entree_CCAM.getListeCodesRegroupement(CStr(Me.date_effet))
        'récupération de la liste des code_regroupement à l'effet choisi et placement dans le combo adhoc
        If listeGroupes Is Nothing Then
            'tableau non instancié
            Me.Close()
            ' Close does not end this method. Without the exit, Count on Nothing would throw.
            Exit Sub
        End If
        Dim choix As Object = Combo1.SelectedItem
        'on commence par blanchir le combo au cas où...
        Combo1.Items.Clear()
        For i = 0 To listeGroupes.Count - 1
            Combo1.Items.Add(listeGroupes(i).code & " (" & listeGroupes(i).lib_Renamed & ")")
            'on gère la trimme explicitée pour être certain d'avoir le même format qu'élément du combo
            If Trim(listeGroupes(i).code) = Mid(Trim(Me.valeur_origine), 1, 3) Then
                Combo1.SelectedIndex = i
            End If
        Next i
        If Not choix Is Nothing AndAlso Combo1.Items.Contains(choix) Then Combo1.SelectedItem = choix
    End Sub
	
	Private Sub effet_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles effet.TextChanged
		'recuression de la liste deroulante
		If IsDate(effet.Text) Then
			Me.date_effet = CDate(effet.Text)
			Call ChargerCombo()
		End If
		VerifSaisie()
	End Sub
	
	Private Sub enreg_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles enreg.Click
        Dim goupe As New GroupeSV
        Dim InStr1 As Integer
        Dim valeur As String

        'récupération du code seul
        InStr1 = InStr(1, Combo1.Text, " ")
        If InStr1 = 0 Then
            valeur = Combo1.Text
        Else
            valeur = Microsoft.VisualBasic.Left(Combo1.Text, InStr1 - 1)
        End If

        ' Option Compare Text makes this ignore case. The update is sent only when the code really
        ' differs.
        If valeur = valeur_origine Then
            Me.Close()
            Exit Sub
        Else
            Call interface_entree_CCAM.miseAJourManuelleValeurCCAM(Me.code_ccam, valeur, effet.Text)
        End If

        CCAM_ReferentielAsauver = True

        Me.Close()
	End Sub
	
	Public Sub VerifSaisie()
        'on ne peut en validation que si une date et un code sont sélectionnés
        If IsDate(effet.Text) Then
            If Not (Combo1.SelectedIndex = -1) Then
                enreg.Enabled = True
            Else
                enreg.Enabled = False
            End If
        Else
            enreg.Enabled = False
        End If
    End Sub

    Private Sub CCAMsaisieRegroupement_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
End Class
