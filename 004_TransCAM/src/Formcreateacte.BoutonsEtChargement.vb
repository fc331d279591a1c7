' Runs the buttons and first load of a form that switches between a compact express layout and an
' advanced layout showing the SSTab1 tab control. Load starts in the compact layout, and Command3
' toggles between the two. Each toggle moves Command1 and Command2 and resizes the form, all
' computed in twips and converted back to pixels. The option buttons set modifie only outside
' enchargement, and Text1 filters and uppercases what is typed.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Partial Friend Class Formcreateacte
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region 
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Close()
	End Sub
	
	''' <summary>
	''' MouseDown fires before Click, so enquite is already True when Command2_Click calls Close.
	''' </summary>
	Private Sub Command2_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Command2.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		enquite = True
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		If SSTab1.Visible Then
			Command3.Text = "Configuration avancée..."
			' Collapsing puts the buttons 150 twips under Command3; with Command3 at 1000 twips
			' and 400 high, they land at 1550.
			Command1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Command3.Top) + VB6.PixelsToTwipsY(Command3.Height) + 150)
			Command2.Top = Command1.Top
			SSTab1.Visible = False
			' The form height is the button bottom plus 550 twips; with 400-high buttons at 1550
			' that gives 2500.
			Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Command1.Top) + VB6.PixelsToTwipsY(Command1.Height) + 550)
			' Moving the form down 1000 twips cancels the upward shift applied when expanding.
			Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Top) + 1000)
		Else
			Command3.Text = "Retour configuration express"
			' Expanding stacks a 150-twip gap, the tab height, Command3's height and another 150
			' twips before the buttons.
			Command1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Command3.Top) + 150 + VB6.PixelsToTwipsY(SSTab1.Height) + VB6.PixelsToTwipsY(Command3.Height) + 150)
			Command2.Top = Command1.Top
			'Be sure that the tab control is on the first tab (tabs are numbered cero based)
			SSTab1.SelectedIndex = 0
			SSTab1.Visible = True
			Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Command1.Top) + VB6.PixelsToTwipsY(Command1.Height) + 550)
			Me.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Top) - 1000)
			Framecategorie.Visible = True
		End If
	End Sub
	
	Private Sub Formcreateacte_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		SSTab1.Visible = False
		Command1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Command3.Top) + VB6.PixelsToTwipsY(Command3.Height) + 150)
		Command2.Top = Command1.Top
		Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Command1.Top) + VB6.PixelsToTwipsY(Command1.Height) + 550)
		Frame6.Visible = True
		Frame7.Visible = True
		Frame8.Visible = True
		Framecategorie.Visible = True
	End Sub
	
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
		' Only the option becoming checked counts, and nothing is flagged while enchargement is
		' True.
		If eventSender.Checked Then
			If Not enchargement Then
				modifie = True
			End If
		End If
	End Sub
	
	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
		If eventSender.Checked Then
			If Not enchargement Then
				modifie = True
			End If
		End If
	End Sub
	
	Private Sub Text1_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Enter moves focus on to Text2.
		If KeyCode = System.Windows.Forms.Keys.Return Then
			Text2.Focus()
		End If
	End Sub
	
	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Digits are rejected by zeroing the key and setting Handled; any other character is
		' uppercased, so "a" becomes "A".
		If KeyAscii >= Asc("0") And KeyAscii <= Asc("9") Then
			KeyAscii = 0
		Else
			KeyAscii = Asc(UCase(Chr(KeyAscii)))
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
