' Asks the user when the next purge should run and records the answer in the Purge section of the
' INI file named by structures_publiques_generales.tcecini. Four radio buttons in the Option1
' array choose the mode, and the second and third reveal Combo1, which picks a delay. Load fills
' the combo and checks the first button. Option1_CheckedChanged then hides the combo, or moves and
' refills it, as the choice changes. Command1 writes purgeafaire and, for the first three buttons,
' datemini, then closes the form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmquestionpurge
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Only the buttons' Checked flags decide what is written. The WritePrivateProfileString
	''' results are kept in resultat but never tested, so the form closes even when a write fails.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		'Ok, on va regarder le choix, on sauvegarde tout ca dans TCE.INI
		
		Dim resultat As Integer
		Dim decalage As Integer
		
		' First button: purgeafaire becomes 2 and datemini becomes today's date in dd/MM/yyyy
		' form.
		If Option1(0).Checked = True Then
			resultat = WritePrivateProfileString("Purge", "purgeafaire", "2", structures_publiques_generales.tcecini)
			
			resultat = WritePrivateProfileString("Purge", "datemini", Now.ToString("dd/MM/yyyy"), structures_publiques_generales.tcecini)
		End If
		
		If Option1(1).Checked = True Then
			'on cherche à quelle date on va la refaire
			resultat = WritePrivateProfileString("Purge", "purgeafaire", "2", structures_publiques_generales.tcecini)
			
			Select Case Combo1.SelectedIndex
				' Is <= 0 also catches -1, the index when nothing is selected, giving a zero-day
				' delay.
				Case Is <= 0
					decalage = 0
				Case 1
					decalage = 1
				Case 2
					decalage = 30
				Case 3
					decalage = 365
			End Select
			
			' Example: "Dans un mois" is index 2, so decalage is 30 and datemini is the date 30
			' days after today.
			resultat = WritePrivateProfileString("Purge", "datemini", DateAdd(DateInterval.Day, decalage, Now).ToString("dd/MM/yyyy"), structures_publiques_generales.tcecini)
		End If
		
		' Third button uses the same delay table as the second but stores purgeafaire 0 instead of
		' 2.
		If Option1(2).Checked = True Then
			
			resultat = WritePrivateProfileString("Purge", "purgeafaire", "0", structures_publiques_generales.tcecini)
			
			'on cherche à quelle date on va la refaire
			
			Select Case Combo1.SelectedIndex
				Case Is <= 0
					decalage = 0
				Case 1
					decalage = 1
				Case 2
					decalage = 30
				Case 3
					decalage = 365
			End Select
			
			resultat = WritePrivateProfileString("Purge", "datemini", DateAdd(DateInterval.Day, decalage, Now).ToString("dd/MM/yyyy"), structures_publiques_generales.tcecini)
			
		End If
		
		' Fourth button writes purgeafaire 3 and leaves any existing datemini untouched.
		If Option1(3).Checked = True Then
			resultat = WritePrivateProfileString("Purge", "purgeafaire", "3", structures_publiques_generales.tcecini)
			
		End If
		
		Me.Close()
		
	End Sub
	
	Private Sub frmquestionpurge_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        ' These items are only a first fill; choosing the second or third button clears and
        ' refills them.
        Combo1.Items.Add("Plus tard aujourd'hui")
        Combo1.Items.Add("Demain")
        Combo1.Items.Add("Dans un mois")
        Combo1.Items.Add("Dans un an")

		' Checking the first button raises Option1_CheckedChanged, which hides the combo at start.
		_Option1_0.Checked = True
		
	End Sub
	
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
		' CheckedChanged fires both for the button losing the check and the one gaining it, and
		' only the newly checked one acts. Reading Checked on an Object relies on Option Strict
		' Off.
		If eventSender.Checked Then
			Dim Index As Short = Option1.GetIndex(eventSender)
			Select Case Index
				Case 1
					Combo1.Visible = True
					' The combo is moved level with the chosen button and reset to "Plus tard
					' aujourd'hui".
					Combo1.Top = Option1(Index).Top
					
					' Clearing first keeps exactly four entries, so indexes 0 to 3 match the delay
					' table in Command1_Click.
					Combo1.Items.Clear()
					Combo1.Items.Add("Plus tard aujourd'hui")
					Combo1.Items.Add("Demain")
					Combo1.Items.Add("Dans un mois")
					Combo1.Items.Add("Dans un an")
					
					Combo1.SelectedIndex = 0
					
				Case 2
					Combo1.Visible = True
					Combo1.Top = Option1(Index).Top
					
					Combo1.Items.Clear()
					Combo1.Items.Add("Plus tard aujourd'hui")
					Combo1.Items.Add("Demain")
					Combo1.Items.Add("Dans un mois")
					Combo1.Items.Add("Dans un an")
					
					Combo1.SelectedIndex = 0
				Case 0, 3
					Combo1.Visible = False
			End Select
		End If
	End Sub
	
	Private Sub _Option1_1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Option1_1.CheckedChanged
		
	End Sub
	
	Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged
		
	End Sub
End Class
