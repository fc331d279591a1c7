' Dialog that lists the situations of a card and lets the user pick one whose speciality passes
' estSpecialiteValide. When situcps is not supplied, both loading and the OK button fall back to
' the global situcps2 and bloc1cps2. situcps, bloc1cps and pourRemplacant must be set before the
' form loads, and valide and numSituation report the choice once it closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Public Class choixsitucps2
	Inherits System.Windows.Forms.Form
	
	Public pourRemplacant As Boolean
	''' <summary>
	''' Stays False unless OK succeeds, so closing through Command2 or the window leaves it False.
	''' </summary>
	Public valide As Boolean = False
	Public situcps() As Structures_publiques_services.SSVBloc
	Public bloc1cps As Structures_publiques_services.SSVBloc
	Public numSituation As Short
	
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim champSpecialite As Object
		If situcps Is Nothing Then
			' List rows are 0-based but situations are 1-based, so row 0 maps to situation 1.
			champSpecialite = situcps2(List1.SelectedIndex + 1).Fields(13)
		Else
			champSpecialite = situcps(List1.SelectedIndex + 1).Fields(13)
		End If
		' Val reads the leading number of the field, so "07" gives 7 and an empty or non-numeric
		' field gives 0.
		If estSpecialiteValide(CInt(Val(champSpecialite)), pourRemplacant) Then
            Dim n As Short = 1
            ' Pumps pending window messages 5000 times before the choice is stored and the form
            ' closes.
            While n <= 5000
                Application.DoEvents()
                n = n + 1
            End While

            situec2 = List1.SelectedIndex + 1
            numSituation = List1.SelectedIndex + 1
            valide = True
			Me.Close()
		End If
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	Private Sub Command3_Click()
		Me.Close()
		ecccps = 0
		numSituation = 0
		situec = 0
	End Sub
	
	Private Sub choixsitucps2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim monStr As Object
	    For i As Integer = 1 To nbSituations
			If situcps Is Nothing Then
                monStr = "situcps nothing"
                Log(monStr)
                ' Items built from situcps2 leave out the trailing " - " and field 7 that the
                ' situcps branch adds.
                List1.Items.Add(situcps2(i).Fields(5) & " " & situcps2(i).Fields(12) & " " & situcps2(i).Fields(8) & " " & bloc1cps2.Fields(5) & " " & situcps2(i).Fields(15))
			Else
                monStr = "situcps ok"
                Log(monStr)
                monStr = situcps(i).Fields(5) & " " & situcps(i).Fields(12) & " " & situcps(i).Fields(8) & " " & bloc1cps.Fields(5) & " " & situcps(i).Fields(15) & " - " & situcps(i).Fields(7)
				Log(monStr)
                monStr = situcps(i).Fields(13) & " " & situcps(i).Fields(14)
				Log(monStr)
                List1.Items.Add(situcps(i).Fields(5) & " " & situcps(i).Fields(12) & " " & situcps(i).Fields(8) & " " & bloc1cps.Fields(5) & " " & situcps(i).Fields(15) & " - " & situcps(i).Fields(7))
            End If
        Next 
        List1.SelectedIndex = 0
	End Sub
	
	
	Private Sub List1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List1.DoubleClick
		Command1_Click(Command1, New System.EventArgs())
	End Sub
End Class
