Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The sending settings of this workstation, kept in the [ParamEnv] section of the ini file:
''' posteenvoi (this workstation sends the lots), situationcourante and pasdelecturecps.
''' </summary>
Friend Class ParamEnv
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each key is read as an integer from the [ParamEnv] section of the file named by tcecini, and
	''' any non-zero value checks its box. A missing key uses the default given, so
	''' situationcourante starts checked and the other two start unchecked.
	''' </summary>
	Private Sub ParamEnv_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		posteenvoi.Checked = TraitementSydetiaCA.DeclareCS32.GetPrivateProfileInt("ParamEnv", "posteenvoi", 0, structures_publiques_generales.tcecini) <> 0
		situationcourante.Checked = TraitementSydetiaCA.DeclareCS32.GetPrivateProfileInt("ParamEnv", "situationcourante", 1, structures_publiques_generales.tcecini) <> 0
		pasdelecturecps.Checked = TraitementSydetiaCA.DeclareCS32.GetPrivateProfileInt("ParamEnv", "pasdelecturecps", 0, structures_publiques_generales.tcecini) <> 0
	End Sub

	''' <summary>
	''' Each box is written back as "1" or "0", which Load reads back as the same states. The file
	''' is written before the form closes.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		TraitementSydetiaCA.DeclareCS32.WritePrivateProfileString("ParamEnv", "posteenvoi", IIf(posteenvoi.Checked, "1", "0"), structures_publiques_generales.tcecini)
		TraitementSydetiaCA.DeclareCS32.WritePrivateProfileString("ParamEnv", "situationcourante", IIf(situationcourante.Checked, "1", "0"), structures_publiques_generales.tcecini)
		TraitementSydetiaCA.DeclareCS32.WritePrivateProfileString("ParamEnv", "pasdelecturecps", IIf(pasdelecturecps.Checked, "1", "0"), structures_publiques_generales.tcecini)
		Me.Close()
	End Sub

	''' <summary>
	''' Closes without writing, so changes on the form are dropped and the file keeps its earlier
	''' values.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
End Class
