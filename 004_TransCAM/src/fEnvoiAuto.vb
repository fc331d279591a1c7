Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' Shown after an automatic transmission: the date and the result of the last send, as the
''' library wrote them in the [ParamEnv] section of the ini file.
''' </summary>
Friend Class fEnvoiAuto
	Inherits System.Windows.Forms.Form

	Private Sub fEnvoiAuto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		lbldate.Text = "Dernier envoi : " & LireParamEnv("dateheuredernierenvoi")
		lblresultat.Text = LireParamEnv("resultatdernierenvoi")
		If TraitementSydetiaCA.DeclareCS32.GetPrivateProfileInt("ParamEnv", "dernierenvoiok", 0, structures_publiques_generales.tcecini) = 0 Then
			lblresultat.ForeColor = System.Drawing.Color.Red
		End If
	End Sub

	Private Function LireParamEnv(ByVal clef As String) As String
		Dim valeur As String = Space(255)
		Dim l As Integer = TraitementSydetiaCA.DeclareCS32.GetPrivateProfileString("ParamEnv", clef, "", valeur, 255, structures_publiques_generales.tcecini)
		Return Microsoft.VisualBasic.Left(valeur, l)
	End Function

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Me.Close()
	End Sub
End Class
