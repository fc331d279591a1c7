Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The About box: the program's title, version and copyright, read from the assembly.
''' </summary>
Friend Class frmAbout
	Inherits System.Windows.Forms.Form

	Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Text = "A propos de " & My.Application.Info.Title
		lblTitre.Text = My.Application.Info.Title
		lblVersion.Text = "Version " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
		lblCopyright.Text = My.Application.Info.Copyright
		lblDescription.Text = My.Application.Info.Description
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Me.Close()
	End Sub
End Class
