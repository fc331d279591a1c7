''' <summary>
''' Edits three SMTP options, ENVID, NOTIFY and EHLO, which are kept as 0 or 1 values in the
''' Internet section of the profile file named by fisisv32ini. On load, each check box is set from
''' GetPrivateProfileInt, and any nonzero value counts as checked. When a key is absent, ENVID and
''' NOTIFY default to off and EHLO defaults to on. Command1 writes each box back as "0" only when it
''' is Unchecked and as "1" otherwise, then closes the form. Command2 closes the form without
''' writing anything, so the file keeps its previous values.
''' </summary>
Friend Class FrmAdvSMTP
	Inherits System.Windows.Forms.Form
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		Dim valeur As Integer
		
		If CheckENVID.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			valeur = WritePrivateProfileString("Internet", "ENVID", "0", fisisv32ini)
		Else
			valeur = WritePrivateProfileString("Internet", "ENVID", "1", fisisv32ini)
		End If
		If CheckNOTIFY.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			valeur = WritePrivateProfileString("Internet", "NOTIFY", "0", fisisv32ini)
		Else
			valeur = WritePrivateProfileString("Internet", "NOTIFY", "1", fisisv32ini)
		End If
		If CheckEHLO.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			valeur = WritePrivateProfileString("Internet", "EHLO", "0", fisisv32ini)
		Else
			valeur = WritePrivateProfileString("Internet", "EHLO", "1", fisisv32ini)
		End If
		Me.Close()
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	
	Private Sub FrmAdvSMTP_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim valeur As Integer
		valeur = GetPrivateProfileInt("Internet", "ENVID", 0, fisisv32ini)
		If valeur = 0 Then
			CheckENVID.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			CheckENVID.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		valeur = GetPrivateProfileInt("Internet", "NOTIFY", 0, fisisv32ini)
		If valeur = 0 Then
			CheckNOTIFY.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			CheckNOTIFY.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		valeur = GetPrivateProfileInt("Internet", "EHLO", 1, fisisv32ini)
		If valeur = 0 Then
			CheckEHLO.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			CheckEHLO.CheckState = System.Windows.Forms.CheckState.Checked
		End If
	End Sub
End Class
