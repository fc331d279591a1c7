' Lets the user choose which situation of the loaded card to work under, and turns situations on
' or off for this workstation. The list is built from situcps(1) to situcps(indbcps - 1), so list
' index i always stands for situcps(i + 1). A per-workstation flag for each situation is kept in
' the "general" section of the tcecini file, under a key made from Fields(8) followed by
' "desactivee". Loading clears the three public flags. Confirming a choice loads the situation,
' sets okChoixSituation and closes the form, while Command2 sets erreurCritique instead.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class choixsitucps
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Set only by Command2; reset to False each time the form loads.
	''' </summary>
	Public erreurCritique As Boolean = False
	''' <summary>
	''' Becomes True only after chargerSituationCps succeeds for the chosen entry.
	''' </summary>
	Public okChoixSituation As Boolean = False
	Public fse_valide As Boolean = True
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim OkLectureBloc02 As Boolean
		Dim situcourante As Short
		Dim valrettcp As Boolean
		Dim ecrituredelasituation As Short
		OkLectureBloc02 = True

        ' The list index is zero-based and situcps is one-based, so index 0 loads situation 1. The
        ' form stays open if loading fails.
        If Interface_entree_cps.chargerSituationCps(List1.SelectedIndex + 1, fse_valide, OkLectureBloc02) Then
            ecccps = 0
            ' Stores bloc1cps.Fields(5) under lastcps in the ini file as soon as a choice
            ' succeeds.
            WritePrivateProfileString("general", "lastcps", bloc1cps.Fields(5), tcecini)

            initialisationParametresFeuilleDeSoins()
            Call interface_librairie.init_interface_parfds()

            okChoixSituation = True
            oklirecps = 0

            Me.Close()
        End If
    End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		ecccps = 0
		situec = 0
        MsgBox("Aucun praticien en cours ... arrêt de TransCAM")
        erreurCritique = True
	End Sub
	
	Private Sub desactiver_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles desactiver.Click
		Dim i As Short
		Dim j As Short
		Dim i_tmp As Short
		Dim cliptmp As String
        Dim j_tmp As Short
		Dim desactiverpossible As Boolean
		desactiverpossible = False
        j_tmp = List1.SelectedIndex + 1
		' A stored value of 1 means the situation is deactivated. Reactivating needs only a
		' confirmation, because it can never leave the workstation with no usable situation.
		If GetPrivateProfileint("general", situcps(j_tmp).Fields(8) & "desactivee", 0, tcecini) = 1 Then
			If MsgBox("Cette situation va être réactivée sur ce poste, êtes vous sûr de vouloir la réactiver ?", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                cliptmp = WritePrivateProfileString("general", situcps(j_tmp).Fields(8) & "desactivee", "0", tcecini)
                i_tmp = List1.SelectedIndex
                charger_liste_situations()
                ' Rebuilding the list moves the selection to the first active entry, so the index
                ' saved just before is put back.
                List1.SelectedIndex = i_tmp
            End If
		Else
			
			' Deactivation is allowed only if some other entry is still active. For example, with
			' three entries where entry 2 is already off, turning off entry 1 is allowed because
			' entry 3 is still active.
			For j = 0 To List1.Items.Count - 1
				If j <> List1.SelectedIndex Then
                    If GetPrivateProfileint("general", situcps(j + 1).Fields(8) & "desactivee", 0, tcecini) = 0 Then
						desactiverpossible = True
					End If
				End If
			Next j
			
			
			If desactiverpossible Then
				If MsgBox("Cette situation va être désactivée sur ce poste !!", MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
                    cliptmp = WritePrivateProfileString("general", situcps(j_tmp).Fields(8) & "desactivee", "1", tcecini)
                    i_tmp = List1.SelectedIndex
                    charger_liste_situations()
                    List1.SelectedIndex = i_tmp
                End If
			Else
				MsgBox("On ne peut désactiver toutes les situations !!")
			End If
		End If
	End Sub
	
	Private Sub charger_liste_situations()
		Dim i As Integer
		Dim label_desactive As String
        ' Setting ecccps to -1 clears the current choice until Command1 sets it to 0.
        ecccps = -1
        List1.Items.Clear()

        ' With indbcps = 4, this adds three entries, taken from situcps(1) to situcps(3).
        For i = 1 To indbcps - 1
            If GetPrivateProfileint("general", situcps(i).Fields(8) & "desactivee", 0, tcecini) = 0 Then
                label_desactive = ""
            Else
                label_desactive = " (Désactivée)"
            End If
            List1.Items.Add(situcps(i).Fields(5) & " " & situcps(i).Fields(12) & " " & situcps(i).Fields(8) & " " & bloc1cps.Fields(5) & " " & situcps(i).Fields(15) & label_desactive)
            ' Only the first active entry gets selected, which also fills in the details through
            ' SelectedIndexChanged. If every entry is deactivated, nothing is selected.
            If (label_desactive = "") AndAlso (List1.SelectedIndex = -1) Then
                List1.SelectedIndex = List1.Items.Count - 1
            End If
        Next i

	End Sub
	
	Private Sub choixsitucps_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		erreurCritique = False
		okChoixSituation = False
		fse_valide = True
		
		Call charger_liste_situations()
	End Sub
	
	Private Sub List1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.SelectedIndexChanged
		Frame1.Visible = True
		Text1.Text = ""
		' The surname and first name come from bloc1cps, so they are the same for every entry. The
		' other fields come from the selected situation.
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

        ' The button caption shows the action it will take: "D" deactivates an active entry, and
        ' "A" reactivates a deactivated one.
        If GetPrivateProfileint("general", situcps(List1.SelectedIndex + 1).Fields(8) & "desactivee", 0, tcecini) = 0 Then
            desactiver.Text = "D"
        Else
            desactiver.Text = "A"
        End If
	End Sub
	
	Private Sub List1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.DoubleClick
        ' A double-click follows the same path as confirming with Command1.
        Command1_Click(Command1, New System.EventArgs())
    End Sub
End Class
