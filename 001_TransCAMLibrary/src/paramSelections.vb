' A settings form that shows up to four groups of checkboxes and stores each checkbox as "0" or
' "1" in an INI file through profile read and write calls. Setting Mode chooses the visible groups
' and stacks them with the buttons; m_mode then limits which sections Enregistrer writes. On load,
' Charger reads every key of every group, whatever the mode, and Command1 is disabled until a
' checkbox changes. Command1 saves and closes, Command2 closes without writing, and Command3 asks
' for confirmation, writes empty values for the current mode's groups, then reloads.
Option Strict Off
Option Explicit On
Partial Public Class paramSelections
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Each value selects one frame and its INI keys. TOUT selects all four, so every test in Mode
	''' and Enregistrer is written as "this value Or TOUT".
	''' </summary>
	Public Enum e_Mode
		TOUT = 0 'Tous les groupes de Frame
		FACT_PDT = 1 'Frame1
		FACT_TLA = 2 'Frame2
		GEST_FACT = 3 'Frame3
		CORB_DEPART = 4 'Frame4
	End Enum
	
	''' <summary>
	''' Read by Enregistrer as well as set by Mode. If Mode is never assigned, the field stays 0
	''' (TOUT), so saving writes all groups, and the designer layout is left untouched.
	''' </summary>
	Private m_mode As e_Mode
	
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Public WriteOnly Property Mode() As e_Mode
		Set(ByVal Value As e_Mode)
			
			m_mode = Value
			
			' posY is a running vertical cursor in twips, converted to pixels only when assigned
			' to Top. Each visible block advances it by its own height plus a 90-twip gap.
			' Example: in FACT_TLA mode with Frame2 1200 twips tall, Frame2 sits at 90 and
			' Command3 at 90+1200+90 = 1380.
			Dim posY As Integer
			
			posY = 90
			
			' All frames are hidden first so that frames left visible by an earlier Mode
			' assignment do not stay on screen.
			Frame1.Visible = False
			Frame2.Visible = False
			Frame3.Visible = False
			Frame4.Visible = False
			
			' The blocks run in order 1 to 4, so in TOUT the frames stack top-down in that order
			' with no overlap. A single mode shows one frame at the top.
			If m_mode = e_Mode.FACT_PDT Or m_mode = e_Mode.TOUT Then
				Frame1.Visible = True
				Frame1.Top = mimpgrid._TwipsToPixelsY(posY)
				
				posY = posY + mimpgrid._PixelsToTwipsY(Frame1.Height) + 90
			End If
			If m_mode = e_Mode.FACT_TLA Or m_mode = e_Mode.TOUT Then
				Frame2.Visible = True
				Frame2.Top = mimpgrid._TwipsToPixelsY(posY)
				
				posY = posY + mimpgrid._PixelsToTwipsY(Frame2.Height) + 90
			End If
			If m_mode = e_Mode.GEST_FACT Or m_mode = e_Mode.TOUT Then
				Frame3.Visible = True
				Frame3.Top = mimpgrid._TwipsToPixelsY(posY)
				
				posY = posY + mimpgrid._PixelsToTwipsY(Frame3.Height) + 90
			End If
			If m_mode = e_Mode.CORB_DEPART Or m_mode = e_Mode.TOUT Then
				Frame4.Visible = True
				Frame4.Top = mimpgrid._TwipsToPixelsY(posY)
				
				posY = posY + mimpgrid._PixelsToTwipsY(Frame4.Height) + 90
			End If
			
			' The buttons always come after the last visible frame: Command3 first, then Command2
			' one row below.
			Command3.Top = mimpgrid._TwipsToPixelsY(posY)
			posY = posY + mimpgrid._PixelsToTwipsY(Command3.Height) + 90
			
			Command2.Top = mimpgrid._TwipsToPixelsY(posY)
			posY = posY + mimpgrid._PixelsToTwipsY(Command2.Height) + 90
			
			' Command1 is placed on the same row as Command2, so posY is advanced only once for
			' that row.
			Command1.Top = Command2.Top
			
			' The form height is the cursor after the last button plus 500 twips of padding.
			Me.Height = mimpgrid._TwipsToPixelsY(posY + 500)
			
		End Set
	End Property
	
	Private Sub Ckfs1_Click(ByRef Index As Short, ByRef Value As Short)
		Command1.Enabled = True
	End Sub
	
	''' <summary>
	''' Every checkbox change enables Command1, so saving is offered only after the user has edited
	''' something. This includes changes made in code, such as those made by Charger.
	''' </summary>
	Private Sub ckFS11_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS11.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS12_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS12.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS13_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS13.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub CkFS14_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS14.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS15_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS15.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub Ckfs16_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckfs16.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub CkFS17_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS17.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub CkFS18_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS18.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub CkFS19_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkFS19.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub CkFS2_Click(ByRef Index As Short, ByRef Value As Short)
		Command1.Enabled = True
	End Sub
	
	''' <summary>
	''' The ckFS2x boxes belong to Frame2 and map to the TLA-prefixed keys of the signfse section.
	''' </summary>
	Private Sub ckFS21_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS21.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS25_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS25.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS26_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS26.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub CkFS3_Click(ByRef Index As Short, ByRef Value As Short)
		Command1.Enabled = True
	End Sub
	
	''' <summary>
	''' The ckFS3x boxes belong to Frame3 and map to the gestionfse section.
	''' </summary>
	Private Sub ckFS31_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS31.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS32_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS32.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS33_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS33.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS34_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS34.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS35_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS35.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS36_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS36.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS37_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS37.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS38_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS38.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckFS39_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckFS39.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckLot_Click(ByRef Index As Short, ByRef Value As Short)
		Command1.Enabled = True
	End Sub
	
	''' <summary>
	''' The ckLot boxes belong to Frame4 and map to the outbox section.
	''' </summary>
	Private Sub CkLot1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CkLot1.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckLot2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckLot2.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckLot3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckLot3.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckLot4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckLot4.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	Private Sub ckLot5_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ckLot5.CheckStateChanged
		Command1.Enabled = True
	End Sub
	
	''' <summary>
	''' reinit False writes the current check states, but only for the groups selected by m_mode.
	''' Edits in hidden frames are not written.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Enregistrer(False)
        Me.Close()
	End Sub

	''' <summary>
	''' Nothing is written, so the next Charger call rereads the file unchanged.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
	End Sub
	
	''' <summary>
	''' All four groups are loaded regardless of m_mode. The third argument is the value used when
	''' the key is absent. The integer read is assigned straight to CheckState under Option Strict
	''' Off, so 0 means unchecked and 1 means checked. A value outside 0 to 2 is not a valid
	''' CheckState and the setter rejects it.
	''' </summary>
	Public Sub Charger()
		
		ckFS11.CheckState = declare32.GetPrivateProfileint("signfse", "Check1Def", 0, structures_publiques_librairie.tcecini)
		ckFS12.CheckState = declare32.GetPrivateProfileint("signfse", "Check2Def", 1, structures_publiques_librairie.tcecini)
		ckFS13.CheckState = declare32.GetPrivateProfileint("signfse", "Check3Def", 1, structures_publiques_librairie.tcecini)
		CkFS14.CheckState = declare32.GetPrivateProfileint("signfse", "Check4Def", 1, structures_publiques_librairie.tcecini)
		ckFS15.CheckState = declare32.GetPrivateProfileint("signfse", "Check5Def", 1, structures_publiques_librairie.tcecini)
		Ckfs16.CheckState = declare32.GetPrivateProfileint("signfse", "Check6Def", 1, structures_publiques_librairie.tcecini)
		CkFS17.CheckState = declare32.GetPrivateProfileint("signfse", "Check7Def", 0, structures_publiques_librairie.tcecini)
		CkFS18.CheckState = declare32.GetPrivateProfileint("signfse", "Check8Def", 0, structures_publiques_librairie.tcecini)
		CkFS19.CheckState = declare32.GetPrivateProfileint("signfse", "Check9Def", 1, structures_publiques_librairie.tcecini)
		
		' The TLA keys share the signfse section with Frame1. Only keys 1, 5 and 6 exist,
		' distinguished from Frame1's keys by the TLA prefix.
		ckFS21.CheckState = declare32.GetPrivateProfileint("signfse", "TLACheck1Def", 0, structures_publiques_librairie.tcecini)
		ckFS25.CheckState = declare32.GetPrivateProfileint("signfse", "TLACheck5Def", 1, structures_publiques_librairie.tcecini)
		ckFS26.CheckState = declare32.GetPrivateProfileint("signfse", "TLACheck6Def", 1, structures_publiques_librairie.tcecini)
		
		' gestionfse reuses the same key names as Frame1 (Check1Def to Check9Def), so the section
		' name alone tells the two groups apart.
		ckFS31.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check1Def", 0, structures_publiques_librairie.tcecini)
		ckFS32.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check2Def", 1, structures_publiques_librairie.tcecini)
		ckFS33.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check3Def", 1, structures_publiques_librairie.tcecini)
		ckFS34.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check4Def", 1, structures_publiques_librairie.tcecini)
		ckFS35.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check5Def", 1, structures_publiques_librairie.tcecini)
		ckFS36.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check6Def", 1, structures_publiques_librairie.tcecini)
		ckFS37.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check7Def", 0, structures_publiques_librairie.tcecini)
		ckFS38.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check8Def", 0, structures_publiques_librairie.tcecini)
		ckFS39.CheckState = declare32.GetPrivateProfileint("gestionfse", "Check9Def", 0, structures_publiques_librairie.tcecini)
		
		' The outbox section holds five keys, Check1Def to Check5Def.
		CkLot1.CheckState = declare32.GetPrivateProfileint("outbox", "Check1Def", 1, structures_publiques_librairie.tcecini)
		ckLot2.CheckState = declare32.GetPrivateProfileint("outbox", "Check2Def", 1, structures_publiques_librairie.tcecini)
		ckLot3.CheckState = declare32.GetPrivateProfileint("outbox", "Check3Def", 1, structures_publiques_librairie.tcecini)
		ckLot4.CheckState = declare32.GetPrivateProfileint("outbox", "Check4Def", 0, structures_publiques_librairie.tcecini)
		ckLot5.CheckState = declare32.GetPrivateProfileint("outbox", "Check5Def", 0, structures_publiques_librairie.tcecini)
		
	End Sub
	
	''' <summary>
	''' Each key is written with the same pattern: Val0 is the section, Val1 the key and Val2 the
	''' text from valeur. Key names and sections must stay identical to those read in Charger, or a
	''' saved value will not come back on load.
	''' </summary>
	Public Sub Enregistrer(ByRef reinit As Boolean)
		
		Dim Val0, Val1, Val2 As String
		
		' Example: ckFS12 checked (state 1) with reinit False writes signfse/Check2Def = "1". An
		' indeterminate state (2) writes "0", because valeur turns anything other than 1 into "0".
		If m_mode = e_Mode.FACT_PDT Or m_mode = e_Mode.TOUT Then
			Val0 = "signfse"
			Val1 = "Check1Def"
			Val2 = valeur(CShort(ckFS11.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "Check2Def"
			Val2 = valeur(CShort(ckFS12.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "Check3Def"
			Val2 = valeur(CShort(ckFS13.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "Check4Def"
			Val2 = valeur(CShort(CkFS14.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "Check5Def"
			Val2 = valeur(CShort(ckFS15.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "Check6Def"
			Val2 = valeur(CShort(Ckfs16.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "Check7Def"
			Val2 = valeur(CShort(CkFS17.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "Check8Def"
			Val2 = valeur(CShort(CkFS18.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "Check9Def"
			Val2 = valeur(CShort(CkFS19.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
		End If
		
		' This block also writes to signfse, but only the TLA keys, so it never overwrites
		' Frame1's Check keys in the same section.
		If m_mode = e_Mode.FACT_TLA Or m_mode = e_Mode.TOUT Then
			Val0 = "signfse"
			Val1 = "TLACheck1Def"
			Val2 = valeur(CShort(ckFS21.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "TLACheck5Def"
			Val2 = valeur(CShort(ckFS25.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "signfse"
			Val1 = "TLACheck6Def"
			Val2 = valeur(CShort(ckFS26.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
		End If
		
		If m_mode = e_Mode.GEST_FACT Or m_mode = e_Mode.TOUT Then
			Val0 = "gestionfse"
			Val1 = "Check1Def"
			Val2 = valeur(CShort(ckFS31.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "gestionfse"
			Val1 = "Check2Def"
			Val2 = valeur(CShort(ckFS32.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "gestionfse"
			Val1 = "Check3Def"
			Val2 = valeur(CShort(ckFS33.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "gestionfse"
			Val1 = "Check4Def"
			Val2 = valeur(CShort(ckFS34.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "gestionfse"
			Val1 = "Check5Def"
			Val2 = valeur(CShort(ckFS35.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "gestionfse"
			Val1 = "Check6Def"
			Val2 = valeur(CShort(ckFS36.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "gestionfse"
			Val1 = "Check7Def"
			Val2 = valeur(CShort(ckFS37.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "gestionfse"
			Val1 = "Check8Def"
			Val2 = valeur(CShort(ckFS38.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "gestionfse"
			Val1 = "Check9Def"
			Val2 = valeur(CShort(ckFS39.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
		End If
		
		' Outbox keys are written only in CORB_DEPART or TOUT mode.
		If m_mode = e_Mode.CORB_DEPART Or m_mode = e_Mode.TOUT Then
			Val0 = "outbox"
			Val1 = "Check1Def"
			Val2 = valeur(CShort(CkLot1.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "outbox"
			Val1 = "Check2Def"
			Val2 = valeur(CShort(ckLot2.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "outbox"
			Val1 = "Check3Def"
			Val2 = valeur(CShort(ckLot3.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "outbox"
			Val1 = "Check4Def"
			Val2 = valeur(CShort(ckLot4.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
			Val0 = "outbox"
			Val1 = "Check5Def"
			Val2 = valeur(CShort(ckLot5.CheckState), reinit)
			declare32.WritePrivateProfileString(Val0, Val1, Val2, structures_publiques_librairie.tcecini)
		End If
		
	End Sub
	
	''' <summary>
	''' DefaultButton2 makes "No" the default answer, so pressing Enter does not reset anything.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		
		If MsgBox("Voulez-vous vraiment revenir au paramétrage standard ?" & vbCrLf & "(Paramétrage par défaut après installation de TransCAM)", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "TransCAM") = MsgBoxResult.Yes Then
			' Empty values are written first, then Charger rereads the file so the boxes show what
			' is now stored. Only the groups of the current m_mode are cleared.
			Enregistrer((True))
			Charger()
			' Command1 is disabled after Charger, because Charger's CheckState assignments fire
			' the change handlers, which enable it.
			Command1.Enabled = False
            Me.Close()
		End If
		
	End Sub
	
	Private Sub paramSelections_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' The order matters: loading fires CheckStateChanged on each box and enables Command1, so
		' Command1 has to be disabled afterwards to start in the "nothing changed" state.
		Charger()
		Command1.Enabled = False
		
	End Sub
	
	''' <summary>
	''' reinit takes priority over the state, so a reset writes an empty string for every box.
	''' Otherwise only 1 gives "1"; 0, 2 or any other value gives "0". Neither ByRef argument is
	''' changed.
	''' </summary>
	Public Function valeur(ByRef v As Short, ByRef reinit As Boolean) As String
		
		If reinit Then
			valeur = ""
		Else
			If v = 1 Then
				valeur = "1"
			Else
				valeur = "0"
			End If
		End If
		
	End Function
	
	''' <summary>
	''' The frame's name is matched case-insensitively to a control name. Every direct child of the
	''' form whose whole name equals that name, ignoring case, gets Enabled = b; the match is on the
	''' full name, not a prefix. The GroupBox itself is then switched too, and in Windows Forms a
	''' disabled GroupBox also disables its children.
	''' </summary>
	Public Sub ActiverFrame(ByRef f As GroupBox, ByRef b As Boolean)
		Dim k As Integer
		Dim StrRef As String
		
		StrRef = ""
		Select Case UCase(f.Name)
			Case "FRAME1"
				StrRef = "ckFS1"
			Case "FRAME2"
				StrRef = "ckFS2"
			Case "FRAME3"
				StrRef = "ckFS3"
			Case "FRAME4"
				StrRef = "ckLot"
		End Select
		
		For k = 0 To Me.Controls.Count - 1
			If UCase(Me.Controls(k).Name) = UCase(StrRef) Then
				Me.Controls(k).Enabled = b
			End If
		Next 
		f.Enabled = b
	End Sub
End Class
